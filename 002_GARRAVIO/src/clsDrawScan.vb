' Draws spectral scans held by the parent frmUVIS form into the picture box given by
' _Draw_Settings.Image: curves, point crosses, axes, grid, tick labels, peak and valley marks,
' labels, integral shading, zero lines and fitted Gauss curves. GetMaxValues drives it. FindMax
' and FindMax2 collect value ranges, CalcValues turns the current range into the linear pixel maps
' in FaktorX, bX, FaktorY and bY, and CalcIntervals derives tick spacing. ClearImage then paints a
' fresh bitmap, calling DrawPoints and DrawGraph2 for each scan before it draws the axes. Data
' reach pixels through Xstr and the Ystr family and are drawn through the shared btGR Graphics, so
' ranges and factors must be computed before drawing. SetMyParent must be assigned first; after
' ClearImage, btGR stays open on the shown image so SetPointGrey can add to it.
Imports System.IO
Imports System.Windows.Forms
Imports System.Math
Imports System.Globalization
Imports System.Drawing
Imports System.Drawing.Imaging

Friend Class clsDrawScan
    Implements IDisposable

#Region " declarations "

    ''' <summary>
    ''' The form whose _Scans array, settings, writer and error log every drawing and scaling step
    ''' reads. It is only set through SetMyParent, and until then any member that touches it throws
    ''' a NullReferenceException, except WriteError, which swallows its own failure.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Shared drawing surface for all plotting routines. ClearImage first uses a temporary Graphics
    ''' for the white fill, then reopens this one on Bld.Image and leaves it open, so callers of
    ''' SetPointGrey draw onto the image that is currently shown.
    ''' </summary>
    Friend btGR As System.Drawing.Graphics = Nothing
    Dim disposed As Boolean = False
    ''' <summary>
    ''' Invariant culture, used so that numbers in error messages and the X-axis tick labels always
    ''' use a period as decimal separator whatever the user's locale.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' The target picture box, taken from _Draw_Settings.Image on every GetMaxValues call. Its
    ''' Width and Height are the source of Breite, Höhe and all scaling factors in CalcValues.
    ''' Cleanup disposes it.
    ''' </summary>
    Private Bld As PictureBox = Nothing
    ''' <summary>
    ''' Bitmap being built by ClearImage; once it has been handed to Bld.Image, ClearImage's Finally
    ''' drops this field, so the picture box is its only holder.
    ''' </summary>
    Private bmp As Bitmap

    ''' <summary>
    ''' Drawing switches refreshed per scan in DrawGraph2, from the scan's Smooth, Peak_marks and
    ''' Valley_marks values and from _Draw_Settings. Glätten also chooses the smoothed series
    ''' (GPoint or TGPoint) over the raw ones (EPoint or TPoint) in DrawPoints and
    ''' SetIntegralShadow.
    ''' </summary>
    Private NullZeichnen As Boolean = False
    Private PeakMarken As Boolean = False
    Private ValleyMarken As Boolean = False
    Private Glätten As Boolean = False
    Private UseGauss As Boolean = False

    ''' <summary>
    ''' Pixel distance between axis ticks, set by CalcIntervals and used as the For step in
    ''' ClearImage; the Y spacing is stepped downward from the bottom axis.
    ''' </summary>
    Private StrichabstandX As Integer = 0
    Private StrichabstandY As Integer = 0
    ''' <summary>
    ''' Linear maps from data to pixels: pixel = value * Faktor + b. Example: Bld width 600 with
    ''' MarginX 35 gives Breite 530. An X range of 400 to 800 gives FaktorX 1.325 and bX = 35 - 400
    ''' * 1.325 = -495, so X 400 lands on pixel 35 and X 800 on 565.
    ''' </summary>
    Private FaktorX As Double = 0.0
    Private FaktorY As Double = 0.0
    Private bX As Double = 0.0
    Private bY As Double = 0.0
    ''' <summary>
    ''' Margins of the plot area inside the picture box, fixed at 35 pixels by GetMaxValues before
    ''' any scaling is computed.
    ''' </summary>
    Private MarginX As Integer = 0
    Private MarginY As Integer = 0
    ''' <summary>
    ''' Plot area size in pixels: picture box size minus both margins, recomputed by CalcValues
    ''' whenever the data range is not empty.
    ''' </summary>
    Private Breite As Integer = 0
    Private Höhe As Integer = 0
    ''' <summary>
    ''' Working value range. GetMaxValues overwrites it stage by stage (per-scan range, union of
    ''' scans, present scan, zoom or manual limits), and CalcValues pads and rounds it each time
    ''' before deriving the factors.
    ''' </summary>
    Private Xmin As Double = 0.0
    Private Xmax As Double = 0.0
    Private Ymin As Double = 0.0
    Private Ymax As Double = 0.0
    ''' <summary>
    ''' Separate ranges of the EPoint and TPoint series from the last FindMax call. CalcValues turns
    ''' them into the FaktorYAbs/bYAbs and FaktorYTr/bYTr maps that YstrAbs and YstrTr use for
    ''' labels stored in the other display mode.
    ''' </summary>
    Private YminAbs As Double = 0.0
    Private YmaxAbs As Double = 0.0
    Private YminTr As Double = 0.0
    Private YmaxTr As Double = 0.0
    Private FaktorYAbs As Double = 0.0
    Private FaktorYTr As Double = 0.0
    Private DifYAbs As Double = 0.0
    Private DifYTr As Double = 0.0
    Private bYTr As Double = 0.0
    Private bYAbs As Double = 0.0
    ''' <summary>
    ''' Width and height of the padded data range; a zero value makes CalcValues stop before
    ''' computing factors, leaving the previous factors in place.
    ''' </summary>
    Private DifX As Double = 0.0
    Private DifY As Double = 0.0

    ''' <summary>
    ''' Half size in pixels of the X-shaped point cross in DrawPoints (3 gives a 7-pixel cross) and
    ''' the length of the axis ticks in ClearImage.
    ''' </summary>
    Private Const PunktLänge As Integer = 3
    Private Const StrichLänge As Integer = 5
    ''' <summary>
    ''' Abscissa unit drawn next to the X axis. New sets it to "nm"; ClearImage replaces it with a
    ''' scan's extern_abzisse_unit when one is set, and no shown code sets it back.
    ''' </summary>
    Private Einheit As String = String.Empty

    ''' <summary>
    ''' Index of the present scan, reloaded from _Scan_Values.PresentScan by GetMaxValues,
    ''' ClearImage, DrawGraph2 and the mark routines. A negative value means no scan, and
    ''' GetMaxValues and ClearImage then return without drawing.
    ''' </summary>
    Dim prscan As Integer = 0
    ''' <summary>
    ''' Data coordinates of the zero-line point passed to the previous SetPointGrey call, used to
    ''' join it to the next one.
    ''' </summary>
    Dim OldX As Double = 0.0
    Dim OldY As Double = 0.0
    ''' <summary>
    ''' Largest Y value found by FindMax or FindMax2, taken before CalcValues adds its padding; it
    ''' reads 2.0 until the first GetMaxValues run.
    ''' </summary>
    Private MaximumY As Double = 2.0
    Friend ReadOnly Property Maximum_Y_Value() As Double
        Get
            Return MaximumY
        End Get
    End Property

    ''' <summary>
    ''' Exposes the vertical margin so callers can convert between pixel rows and the plot area.
    ''' </summary>
    Friend ReadOnly Property Margin_Y() As Integer
        Get
            Return MarginY

        End Get
    End Property

#End Region

    ''' <summary>
    ''' Releases the shared Graphics, the bitmap and the picture box referenced by Bld; each field
    ''' is set to Nothing after disposal.
    ''' </summary>
    Private Sub Cleanup()
        ' The Graphics goes first because it may still be drawing onto the bitmap or the displayed
        ' image; each field is cleared so a second Cleanup call skips it.
        Try
            If btGR IsNot Nothing Then btGR.Dispose() : btGR = Nothing
            If bmp IsNot Nothing Then bmp.Dispose() : bmp = Nothing
            If Bld IsNot Nothing Then Bld.Dispose() : Bld = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ''' <summary>
    ''' Standard dispose pattern body. Managed resources are released only when disposing is True,
    ''' but the object is marked disposed on either path, so after a call with False a later
    ''' Dispose() no longer runs Cleanup.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        Try

            If Not disposed Then

                If disposing Then
                    Cleanup()
                    disposed = True
                End If

            End If
            disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public dispose entry; it runs the full cleanup and then takes the object off the
    ''' finalization queue.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Dispose of the managed and unmanaged resources.
            Dispose(True)

            ' Tell the garbage collector not to call the finalizer
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes an exception to the parent's WriteErrorM with the class and caller name in front. Its
    ''' own failure, including a missing parent, is swallowed so that error reporting can never
    ''' throw back into the drawing code.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Try
            Dim b As String = "Class clsDrawScan, " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(b, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the unit text is initialised here; MyParent must be assigned through SetMyParent before
    ''' GetMaxValues or any drawing member is called.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        Try

            Einheit = "nm"
            disposed = False

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setter that links the drawer to its form. It also caches the present scan index straight
    ''' away, so assigning Nothing throws at that read, outside any Try block.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent

        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value

            prscan = MyParent._Scan_Values.PresentScan
        End Set
    End Property

#Region " finding Min and Max "

    ''' <summary>
    ''' Scans one scan's points for the X range and for separate ranges of the EPoint and TPoint
    ''' series, then copies the range of the series being displayed into Ymin and Ymax.
    ''' </summary>
    Private Sub FindMax(ByVal Z2 As Integer)

        Dim Zähler As Integer

        ' The sentinel start values make the first point replace them. A scan with Count 0 leaves
        ' the sentinels in place, for example Xmax at -99999999999.
        Try

            ' setze mal die Werte auf Extrema
            Xmax = -99999999999
            Ymax = -99999999999
            YmaxAbs = -99999999999
            YmaxTr = -99999999999
            Xmin = 99999999999
            Ymin = 99999999999
            YminAbs = 99999999999
            YminTr = 99999999999

            Zähler = 0

            ' erst mal nach Ymin, Ymax und Xmax suchen
            For Zähler = 0 To MyParent._Scans(Z2).Count - 1


                ' The With block re-reads _Scans(Z2) on every iteration; all six comparisons use
                ' the same point index.
                With MyParent._Scans(Z2)

                    If .XPoint(Zähler) > Xmax Then
                        Xmax = .XPoint(Zähler)
                    End If

                    If .XPoint(Zähler) < Xmin Then
                        Xmin = .XPoint(Zähler)
                    End If

                    If .EPoint(Zähler) > YmaxAbs Then
                        YmaxAbs = .EPoint(Zähler)
                    End If

                    If .EPoint(Zähler) < YminAbs Then
                        YminAbs = .EPoint(Zähler)
                    End If

                    If .TPoint(Zähler) > YmaxTr Then
                        YmaxTr = .TPoint(Zähler)
                    End If

                    If .TPoint(Zähler) < YminTr Then
                        YminTr = .TPoint(Zähler)
                    End If

                End With

            Next

            ' ShowExtinction decides which of the two collected ranges becomes the working Y
            ' range; the other one stays in the Abs or Tr fields for the alternate label maps.
            If MyParent._Draw_Settings.ShowExtinction = True Then
                Ymax = YmaxAbs
                Ymin = YminAbs
            Else
                Ymax = YmaxTr
                Ymin = YminTr
            End If

            ' Recorded before the lamp-test override and before any padding, so Maximum_Y_Value
            ' reports the raw peak of the displayed series.
            MaximumY = Ymax

            'Sonderfall Lampentest
            If MyParent._Geraet.IstLampentest = True Then
                ' In lamp-test mode the Y axis starts at zero whatever the data minimum is, while
                ' Ymax keeps the measured maximum.
                Ymin = 0.0
            End If

        Catch ex As Exception
            WriteError("Sub FindMax, Z2 = " & Z2.ToString(CI), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the union of the ranges already stored on each scan by GetMaxValues. Every entry of
    ''' _Scans counts, including those flagged IsDeleted that ClearImage skips when drawing. The Abs
    ''' and Tr ranges are not touched here and keep the values from the last FindMax call.
    ''' </summary>
    Private Sub FindMax2()

        Dim i As Integer
        Try
            i = 0

            Xmax = -99999999999
            Ymax = -99999999999

            Xmin = 99999999999
            Ymin = 99999999999


            For i = 0 To MyParent._Scans.GetUpperBound(0)

                With MyParent._Scans(i)

                    If .Maximum_X_Value > Xmax Then
                        Xmax = .Maximum_X_Value
                    End If

                    If .Minimum_X_Value < Xmin Then
                        Xmin = .Minimum_X_Value
                    End If

                    If .Maximum_Y_Value > Ymax Then
                        Ymax = .Maximum_Y_Value

                    End If

                    If .Minimum_Y_Value < Ymin Then
                        Ymin = .Minimum_Y_Value

                    End If

                End With

            Next
            MaximumY = Ymax
        Catch ex As Exception
            WriteError("Sub FindMax2", ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Main entry point for a redraw. It refreshes margins and target, computes per-scan and
    ''' combined ranges, applies the overwrite, zoom and manual-scale overrides in that order (each
    ''' followed by CalcValues), derives tick spacing, stores the factors in _Scan_Settings and
    ''' finally repaints through ClearImage.
    ''' </summary>
    Friend Sub GetMaxValues()

        prscan = MyParent._Scan_Values.PresentScan
        MarginX = 35
        MarginY = 35
        Bld = MyParent._Draw_Settings.Image

        ' With no present scan nothing is rescaled or repainted, and the image keeps its previous
        ' content.
        If prscan < 0 Then Exit Sub

        'Hauptroutine zum Zeichnen und Setzen der Max- und Min-Werte
        Dim i As Integer
        Try
            i = 0

            ' first check if we have to scan through all values and set max and min
            'for each scan in _Scans
            For i = 0 To MyParent._Scans.GetUpperBound(0)
                ' Each scan gets its own range and factors. The stored min/max are the raw values
                ' rounded to 3 decimals for Y and 2 for X, while FactorX and FactorY come from
                ' CalcValues after it has padded the range.
                FindMax(i)

                With MyParent._Scans(i)

                    .Maximum_Y_Value = Math.Round(Ymax, 3)
                    .Minimum_Y_Value = Math.Round(Ymin, 3)
                    .Minimum_X_Value = Math.Round(Xmin, 2)
                    .Maximum_X_Value = Math.Round(Xmax, 2)
                    CalcValues()

                    .FactorX = FaktorX
                    .FactorY = FaktorY

                End With
            Next

            ' An empty scan list is only logged and signalled with a sound; the rest of the method
            ' still runs.
            If MyParent.Get_Scans_Length < 1 Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Error(" -- critical error in clsDrawScan, GetMaxValues, _Scan_Values.AnzahlScans < 1 !")
            End If

            ' With a single scan the range left by FindMax(0) and its CalcValues call stays in
            ' effect; with several, the union over all scans replaces it.
            If MyParent.Get_Scans_Length > 1 Then
                FindMax2()                  ' find Max-Values of all scans

                CalcValues()                ' calculate the scaling factors

            End If

            ' In overwrite mode the axes follow only the present scan, using the rounded but
            ' unpadded range stored on it during the loop above; CalcValues then pads it again.
            If MyParent._Scan_Settings.Overwrite_Scans = True And MyParent.Get_Scans_Length > 1 Then

                With MyParent._Scans(prscan)

                    Xmin = .Minimum_X_Value
                    Xmax = .Maximum_X_Value
                    Ymin = .Minimum_Y_Value
                    Ymax = .Maximum_Y_Value

                    CalcValues()
                End With


            End If

            ' A zoom view ignores both manual-scale settings and uses the zoom rectangle, which
            ' CalcValues leaves unpadded because Wert is set to 0 in zoom mode.
            If MyParent._Scan_Settings.Is_Zoom_Image = True Then 'überschreibe max Werte bei Zoombild

                Xmin = MyParent._Scan_Settings.Start_Zoom_Value_X
                Ymin = MyParent._Scan_Settings.Start_Zoom_Value_Y

                Xmax = MyParent._Scan_Settings.End_Zoom_Value_X
                Ymax = MyParent._Scan_Settings.End_Zoom_Value_Y

                CalcValues()
            Else
                ' Manual X and Y limits are applied independently, so one axis can be fixed while
                ' the other keeps its automatic range.
                If MyParent._Scan_Settings.Automatic_Scale_X = False Then        'overwrite max XValue

                    Xmin = MyParent._Scan_Settings.Start_Value_X   'right function for Xmin
                    Xmax = MyParent._Scan_Settings.End_Value_X

                    CalcValues()
                End If

                If MyParent._Scan_Settings.Automatic_Scale_Y = False Then
                    Ymax = MyParent._Scan_Settings.End_Value_Y
                    Ymin = MyParent._Scan_Settings.Start_Value_Y
                    CalcValues()
                End If
            End If

            ' Must follow the last CalcValues call, since tick spacing depends on Breite, Höhe and
            ' the final FaktorX and FaktorY.
            CalcIntervals()

            ' The final maps are stored in the settings so other code can convert mouse positions
            ' and data values the same way Xstr and Ystr do.
            MyParent._Scan_Settings.Faktor_X = FaktorX 'save in settings
            MyParent._Scan_Settings.Faktor_Y = FaktorY
            MyParent._Scan_Settings.b_X = bX
            MyParent._Scan_Settings.b_Y = bY
            MyParent._Scan_Settings.Is_New_Scan = False

            ClearImage() ' actual scan

        Catch ex As Exception
            WriteError("Sub GetMaxValues", ex)
        End Try

    End Sub

#Region " calculate factors and intervals "

    ''' <summary>
    ''' Pads and rounds the working range, extends the X range to a multiple of 10, and derives the
    ''' linear pixel maps for the main, Abs and Tr Y ranges from the picture box size and the
    ''' margins.
    ''' </summary>
    Private Sub CalcValues()

        Try

            ' Decimal places come from a tenth of the Y span, computed before the halving below.
            ' Example: Ymin 0.2 and Ymax 1.8 give Wert 0.16 and Stellen 2; halved to 0.08 this
            ' yields Ymax 1.88 and Ymin 0.12.
            Dim Wert As Double = ((Ymax - Ymin) / 10)  ' people like gridlines to be one spaced
            Dim Stellen As Integer = GetStellen(Wert)

            ' Zoom views keep their exact Y limits and round X to 2 decimals above zoom level 1,
            ' otherwise to 1 decimal.
            If MyParent._Scan_Settings.Is_Zoom_Image = True Then ' When Zoomimage factor Wert to zero to reduce the gap of Gridlines
                Wert = 0.0
                If MyParent._Scan_Settings.Zoom_Level > 1 Then
                    Xmax = Math.Round(Xmax, 2)
                    Xmin = Math.Round(Xmin, 2)
                Else
                    Xmax = Math.Round(Xmax, 1)
                    Xmin = Math.Round(Xmin, 1)
                End If
            Else
                ' Outside zoom each Y limit is pushed outward by 5 percent of the span, and the X
                ' limits are rounded to whole units.
                Wert /= 2
                Xmax = Math.Round(Xmax, 0)
                Xmin = Math.Round(Xmin, 0)
            End If

            ' Manual Y limits are used exactly as entered; only the rounding to Stellen decimals
            ' below still applies.
            If MyParent._Scan_Settings.Automatic_Scale_Y = False Then Wert = 0.0   ' One overwrite scan with max and Min Value from _Scan_Values do not need no offset 

            Ymax = Math.Round(Ymax + Wert, Stellen)
            Ymin = Math.Round(Ymin - Wert, Stellen)

            YmaxTr = Math.Round(YmaxTr + Wert, Stellen)
            YminTr = Math.Round(YminTr - Wert, Stellen)

            YmaxAbs = Math.Round(YmaxAbs + Wert, Stellen)
            YminAbs = Math.Round(YminAbs - Wert, Stellen)

            'rounding X-Values so that the range is a multiple of 10
            If ((Xmax - Xmin) Mod 10) <> 0.0 Then
                ' Raises Xmax in steps of 1 until the span divides by 10, with at most ten steps.
                ' Example: 400 to 793 becomes 400 to 800 after seven steps. A fractional span
                ' never hits a multiple, so the loop ends after ten steps with Xmax raised by 10.
                Dim t As Integer = 1
                Do
                    Xmax += 1.0
                    If ((Xmax - Xmin) Mod 10) = 0.0 Then Exit Do
                    t += 1
                Loop Until t > 10
            End If

            DifX = Xmax - Xmin
            ' An empty X or Y range returns before any factor is computed, so the factors from the
            ' previous call stay in use and no division by zero occurs.
            If DifX = 0 Then Exit Sub
            DifY = Ymax - Ymin

            DifYAbs = YmaxAbs - YminAbs
            DifYTr = YmaxTr - YminTr
            If DifY = 0 Then Exit Sub

            ' Example: width 600 gives Breite 530; with X from 400 to 800, FaktorX is 1.325 and bX
            ' is -495.
            Breite = Bld.Width - (MarginX * 2)
            FaktorX = (Breite / (DifX)) ' Scaling factor
            bX = MarginX - (Xmin * FaktorX)

            ' The factor is negative because pixel rows grow downward. Example: height 400 with Y
            ' from 0 to 2 gives FaktorY -165 and bY 365, so Y 2 maps to row 35 and Y 0 to row 365,
            ' the bottom axis.
            Höhe = Bld.Height - (MarginY * 2)
            FaktorY = ((2 * MarginY - Bld.Height) / (DifY)) ' Scaling factor is negative
            bY = MarginY - (Ymax * FaktorY)

            ' These maps use the Abs and Tr ranges; their spans are not checked against zero, and
            ' a zero span makes the double division yield an infinite factor rather than an
            ' exception.
            FaktorYAbs = ((2 * MarginY - Bld.Height) / (DifYAbs)) ' Scaling factor is negative
            bYAbs = MarginY - (YmaxAbs * FaktorYAbs)

            FaktorYTr = ((2 * MarginY - Bld.Height) / (DifYTr)) ' Scaling factor is negative
            bYTr = MarginY - (YmaxTr * FaktorYTr)

        Catch ex As Exception
            WriteError("Sub CalcValues", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Picks the number of decimals for a step size from its magnitude: above 10 gives 0, from 1 up
    ''' to 10 gives 1, and each further decade down adds one, up to 5. Example: 0.16 gives 2.
    ''' Exactly 10, NaN or a failure falls through to 2, and negative steps give 5.
    ''' </summary>
    Private Function GetStellen(ByVal Delta As Double) As Integer

        Try
            If Delta > 10 Then
                Return 0
            ElseIf 10 > Delta And Delta >= 1 Then
                Return 1
            ElseIf 1 > Delta And Delta >= 0.1 Then
                Return 2
            ElseIf 0.1 > Delta And Delta >= 0.01 Then
                Return 3
            ElseIf 0.01 > Delta And Delta >= 0.001 Then
                Return 4
            ElseIf 0.001 > Delta And Delta >= 0.0001 Then
                Return 5
            ElseIf Delta < 0.0001 Then
                Return 5
            End If
        Catch ex As Exception
            WriteError("Function GetStellen, Delta = " & Delta.ToString(CI), ex)
        End Try
        Return 2
    End Function

    ''' <summary>
    ''' Turns a decimal count from GetStellen into a Format$ pattern; 0 gives an integer pattern, 1
    ''' to 5 give that many fixed decimals, and any other count gives two decimals.
    ''' </summary>
    Private Function GetfString(ByVal Stellen As Integer) As String
        Try
            Select Case Stellen
                Case 0 : Return "###0"
                Case 1 : Return "0.0"
                Case 2 : Return "0.00"
                Case 3 : Return "0.000"
                Case 4 : Return "0.0000"
                Case 5 : Return "0.00000"
            End Select
        Catch ex As Exception
            WriteError("Function GetfString, Stellen = " & Stellen.ToString(CI), ex)
        End Try
        Return "##0.00"
    End Function

    ''' <summary>
    ''' Tick spacing in pixels: a tenth of the plot area when scaling is automatic or zoomed,
    ''' otherwise the user's data interval times the scaling factor. Example: Interval_X 50 and
    ''' FaktorX 1.325 give 66 pixels.
    ''' </summary>
    Private Sub CalcIntervals()

        Try
            If MyParent._Scan_Settings.Automatic_Scale_X = True Or MyParent._Scan_Settings.Is_Zoom_Image = True Then
                StrichabstandX = CInt(Breite / 10) ' standart cross-point distance, if AutoScale X = true
            Else
                StrichabstandX = CInt(Math.Round(MyParent._Scan_Settings.Interval_X * FaktorX, 0))
            End If

            ' An interval that rounds to 0 pixels falls back to the tenth-of-width spacing, so the
            ' tick loops in ClearImage always get a non-zero step.
            If StrichabstandX = 0 Then
                StrichabstandX = CInt(Breite / 10)
            End If

            If MyParent._Scan_Settings.Automatic_Scale_Y = True Or MyParent._Scan_Settings.Is_Zoom_Image = True Then
                StrichabstandY = CInt(Höhe / 10) 'standart cross-point distance, if AutoScale Y = true
            Else
                ' Abs is needed because FaktorY is negative; the loop in ClearImage applies the
                ' sign itself by stepping down from the bottom axis.
                StrichabstandY = CInt(Abs(Math.Round((MyParent._Scan_Settings.Interval_Y * FaktorY), 0)))
            End If

            If StrichabstandY = 0 Then StrichabstandY = CInt(Höhe / 10)
        Catch ex As Exception
            WriteError("Sub CalcIntervals", ex)
        End Try

    End Sub

#End Region

#Region " drawing routines"

#Region " Clear Image "

    ''' <summary>
    ''' Rebuilds the displayed image from scratch: a white bitmap replaces the old one, the scans
    ''' are drawn first, and axes, ticks, grid lines, tick labels and axis titles are drawn over
    ''' them. It relies on the fields set by GetMaxValues and leaves btGR open on the new image.
    ''' </summary>
    Private Sub ClearImage() 'cleared picture to set values to new

        Using newFont As New System.Drawing.Font("Arial", 9, FontStyle.Bold)

            Try

                ' Re-read here because ClearImage may run with a present scan that changed since
                ' GetMaxValues.
                prscan = MyParent._Scan_Values.PresentScan
                If prscan < 0 Then Exit Sub

                ' The bitmap matches the picture box size, so its pixel coordinates are exactly
                ' those produced by the current factors.
                bmp = New Bitmap(Bld.Width, Bld.Height)
                If btGR IsNot Nothing Then btGR.Dispose() ' the Graphics of the image shown so far
                btGR = Graphics.FromImage(bmp)

                btGR.Clear(Color.White) ' Fill the image white

                ' The temporary Graphics used for the white fill is released before the bitmap is
                ' shown, so only the Graphics opened below stays alive.
                btGR.Dispose()
                btGR = Nothing

                Dim AltesBild As Image = Bld.Image ' the image shown so far; only the picture box holds it
                Bld.Image = bmp
                If AltesBild IsNot Nothing Then AltesBild.Dispose()

                ' Grid holds the axes and ticks, dash the gray grid lines, and Zeichenmarke the
                ' text brush; all three are disposed when the method ends, including on an early
                ' Exit Sub.
                Using Grid As New Pen(MyParent._Draw_Settings.Grid_Color, MyParent._Draw_Settings.Grid_Line_Width)

                    Using dash As New Pen(System.Drawing.Color.Gray, 1)
                        Using Zeichenmarke As New SolidBrush(MyParent._Draw_Settings.Grid_Color)

                            Dim St_X As Integer = 0
                            Dim St_Y As Integer = 0
                            Dim StrichWert As Double = 0.0
                            Dim StrichString As String = String.Empty
                            Dim i As Integer = 0
                            Dim ZählerX As Integer
                            Dim ZählerY As Integer
                            Dim Formatieren As String
                            Dim Stellen As Integer
                            Dim df As Double
                            Dim df2 As Double

                            ' btGR stays open on the displayed image after this method.
                            ' SetPointGrey draws through it later; the next ClearImage, Cleanup or the scan window's closing disposes it.
                            btGR = Graphics.FromImage(Bld.Image)

                            'parent code values
                            If MyParent._Scan_Settings.Overwrite_Scans = True Then
                                ' In overwrite mode only the present scan is plotted; otherwise
                                ' every scan not flagged IsDeleted is drawn in array order, so
                                ' later scans paint over earlier ones.
                                DrawPoints(prscan) 'just draw present scan on top of image
                            Else
                                For ZählerY = 0 To MyParent._Scans.GetUpperBound(0)  'here for all 
                                    If MyParent._Scans(ZählerY).IsDeleted = False Then 'don't draw deleted ones
                                        DrawPoints(ZählerY)

                                    End If
                                Next
                            End If

                            ' Bottom axis along row MarginY + Höhe, then the left axis along
                            ' column MarginX, both spanning the full plot area.
                            btGR.DrawLine(Grid, MarginX, Höhe + MarginY, Breite + MarginX, Höhe + MarginY)
                            btGR.DrawLine(Grid, MarginX, MarginY, MarginX, Höhe + MarginY)

                            If MyParent._Draw_Settings.Draw_Lines = True Then ' Draw middle cross
                                'Teiler als Konstante
                                i = 0
                                ' The label format comes from the data step between two ticks.
                                ' Example: FaktorY -165 with a 33-pixel spacing gives a step of
                                ' 0.2, plus 0.00005 gives 0.20005, so Stellen is 2 and the pattern
                                ' is "0.00". The small addend lifts a step that arithmetic leaves
                                ' just below a boundary such as 0.1 into the higher bracket.
                                df = invYstr(MarginY + Höhe, prscan)
                                df2 = invYstr(MarginY + Höhe - StrichabstandY, prscan)
                                df2 -= df       'neu
                                df2 += 5.0E-05
                                Stellen = GetStellen(df2)
                                Formatieren = GetfString(Stellen) 'Formatierung Y-Achse
                                If MyParent._Draw_Settings.ShowExtinction = False Then
                                    ' Transmission values above 100000 are labelled in thousands,
                                    ' so the format is chosen for the step divided by 1000.
                                    If Ymax > 100000.0 Then
                                        Stellen = GetStellen(df2 / 1000)
                                        Formatieren = GetfString(Stellen) 'Formatierung Y-Achse
                                    End If
                                End If
                                ' A zero spacing would stop the downward tick loop from advancing,
                                ' so the method logs the state and returns, leaving the image
                                ' without Y ticks and titles.
                                If StrichabstandY = 0 Then
                                    System.Media.SystemSounds.Exclamation.Play()

                                    MyParent._Writer.Save_Error(" --- havy error in clsDrawScan, clsClearImage, StrichabstandY = 0!")
                                    Exit Sub
                                End If

                                ' Walks from the bottom axis up to the top margin. Example: Höhe
                                ' 330 with spacing 33 puts ticks at rows 365, 332 and so on down
                                ' to 35, eleven in all.
                                For ZählerY = MarginY + Höhe To MarginY Step -StrichabstandY 'learning from mistakes, never use "+= StrichabstandY "
                                    btGR.DrawLine(Grid, MarginX, ZählerY, MarginX - StrichLänge, ZählerY)
                                    ' Horizontal grid lines depend on the present scan's Grid_X,
                                    ' and the vertical ones further down on its Grid_Y; negative
                                    ' values switch them off.
                                    If MyParent._Scans(prscan).Grid_X >= 0 Then 'case -1 : gridlines Off ,or case -99, the first start value
                                        btGR.DrawLine(dash, MarginX, ZählerY, MarginX + Breite, ZählerY)
                                    End If
                                    'Eine Ganze Zeitung reicht nicht aus, um all die Zahlen zu bringen, wenn man alle Striche beschriften will
                                    If MyParent._Draw_Settings.Draw_Numbers = True Then 'Striche beschriften

                                        ' Labels sit at the far left of the margin, 14 pixels
                                        ' (MarginY / 2.5) above the tick row, so the text lines up
                                        ' with the tick.
                                        St_X = CInt(MarginX * 0.1)
                                        St_Y = CInt(ZählerY - (MarginY / 2.5))

                                        ' The label is the data value under the tick row, inverted
                                        ' through the present scan's shift and multiplicator, so
                                        ' it changes when that scan's Y_Shift or factor changes.
                                        StrichWert = Math.Round(invYstr(ZählerY, prscan), Stellen)

                                        If MyParent._Draw_Settings.ShowExtinction = False Then
                                            ' werden die Striche nur in ganzen Zahlen beschriftet, 
                                            ' wenn Emission-Wert größer  ist als T = 10.0. 
                                            If Ymax > 100000.0 Then StrichWert /= 1000
                                        End If
                                        ' For lamp lines, unless LetzterLampentest is 4, the value
                                        ' is rounded to an integer and then printed divided by 100
                                        ' with no decimals; this matches the "rE x 10000" title
                                        ' drawn further down.
                                        If MyParent._Scans(prscan).IsLampLine And MyParent._Messungen.LetzterLampentest <> 4 Then

                                            StrichWert = Math.Round(StrichWert, 0)
                                        End If


                                        ' Format$ follows the current culture, so Y labels may use
                                        ' a decimal comma while the X labels below always use a
                                        ' period.
                                        StrichString = Format$(StrichWert, Formatieren)

                                        If MyParent._Scans(prscan).IsLampLine = True AndAlso MyParent._Messungen.LetzterLampentest <> 4 Then
                                            StrichString = Format$(StrichWert / 100, "0")

                                        End If

                                        btGR.DrawString(StrichString, newFont, Zeichenmarke, St_X, St_Y)
                                        i += 1
                                    End If
                                Next
                            End If

                            i = 0 'Zähler für die Striche auf Y-Achse

                            ' A Step of 0 would keep the For loop below from advancing, so a fixed
                            ' 61-pixel spacing is used instead.
                            If StrichabstandX = 0 Then 'bugfixing - avoid a step of zero
                                StrichabstandX = 61
                            End If

                            ' Ticks start at the left axis and stop at the last multiple of the
                            ' spacing that fits within the plot width.
                            For ZählerX = MarginX To (MarginX + Breite) Step StrichabstandX

                                btGR.DrawLine(Grid, ZählerX, Höhe + MarginY, ZählerX, Höhe + MarginY + StrichLänge)
                                If MyParent._Scans(prscan).Grid_Y >= 0 Then 'case -1 : Linien ausgeschaltet ,or case -99, the first start value
                                    btGR.DrawLine(dash, ZählerX, Höhe + MarginY, ZählerX, MarginY)
                                End If
                                If MyParent._Draw_Settings.Draw_Numbers = True Then 'Striche beschriften
                                    'Eine Ganze Zeitung reicht nicht aus, um all die Zahlen zu bringen, wenn man alle Striche beschriftet will

                                    St_X = CInt(ZählerX - MarginX / 2)
                                    ' Labels are centred roughly under each tick, MarginY * 1.3
                                    ' pixels below the top of the bottom margin.
                                    St_Y = CInt((MarginY * 1.3) + Höhe)
                                    ' The label is the data value under the tick pixel, rounded by
                                    ' the lines below. Example: a tick pixel at 399.6 shows 400.
                                    StrichWert = invXstr(ZählerX, prscan)
                                    'try to show zoomimage on abzisse in 0.01 steps
                                    If MyParent._Scan_Settings.Is_Zoom_Image = True Then
                                        ' Zoom views label X with 2 decimals above zoom level 1
                                        ' and with 1 decimal otherwise, matching how CalcValues
                                        ' rounded the zoom limits.
                                        If MyParent._Scan_Settings.Zoom_Level > 1 Then
                                            StrichWert = Math.Round(StrichWert, 2)
                                        Else
                                            StrichWert = Math.Round(StrichWert, 1)
                                        End If

                                    Else
                                        StrichWert = Math.Round(StrichWert, 0)
                                    End If

                                    ' CI forces a period as decimal separator for X labels
                                    ' regardless of the user's culture.
                                    StrichString = StrichWert.ToString(CI)

                                    btGR.DrawString(StrichString, newFont, Zeichenmarke, St_X, St_Y)
                                    i += 1
                                End If

                            Next


                            ' Formatieren is reused here as the Y-axis title: transmission gets
                            ' "T[%]", with "x 1000" when the labels were scaled down above, and
                            ' extinction gets a title chosen by the software culture string.
                            Formatieren = String.Empty

                            If MyParent._Draw_Settings.ShowExtinction = False Then
                                Formatieren = "T[%]"
                                If Ymax > 100000.0 Then Formatieren = "T[%] x 1000"

                            Else
                                If MyParent._Software.MNCultureString = "de-DE" Then
                                    Formatieren = "Ext"
                                Else
                                    Formatieren = "Abs"
                                End If
                            End If

                            'change unit and ordinate in graph when importe from sla file
                            If MyParent._Scans(prscan).extern_abzisse_unit <> String.Empty Then
                                ' Units imported with a scan override both titles; the abscissa
                                ' unit stays in Einheit for later redraws as well.
                                Einheit = MyParent._Scans(prscan).extern_abzisse_unit
                            End If
                            If MyParent._Scans(prscan).extern_ordinate_unit <> String.Empty Then
                                Formatieren = MyParent._Scans(prscan).extern_ordinate_unit
                            End If

                            ' The unit goes to the right of the bottom axis end and the Y title to
                            ' the top-left corner; lamp lines other than test 4 get their own
                            ' fixed title.
                            If MyParent._Draw_Settings.Draw_Text = True Then 'Schrift malen

                                btGR.DrawString(Einheit, newFont, Zeichenmarke, (Breite + MarginX + 10), (Höhe + MarginY))
                                If MyParent._Scans(prscan).IsLampLine = True Then
                                    If MyParent._Messungen.LetzterLampentest <> 4 Then ' Levelbar
                                        btGR.DrawString("rE x 10000", newFont, Zeichenmarke, MarginX / 2, MarginY / 4)
                                    Else
                                        btGR.DrawString(Formatieren, newFont, Zeichenmarke, MarginX / 2, MarginY / 4)
                                    End If

                                Else
                                    btGR.DrawString(Formatieren, newFont, Zeichenmarke, MarginX / 2, MarginY / 4)
                                End If
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Exception
                WriteError("Sub ClearImage", ex)
            Finally

                ' The bitmap now lives only in Bld.Image; dropping the field keeps Cleanup from
                ' disposing the shown image through it.
                bmp = Nothing
            End Try

        End Using

    End Sub

#End Region ' Clear Image

#Region " DrawPoints "

    ''' <summary>
    ''' Draws a cross at every point of one scan when point display is on, then always hands the
    ''' scan to DrawGraph2 for the curve and its overlays.
    ''' </summary>
    Private Sub DrawPoints(ByVal Pos As Integer)

        Dim c1 As Integer = 0
        Dim c2 As Integer = 0
        Dim PunktMarke As Pen = Nothing

        Try

            If MyParent._Draw_Settings.Draw_Points = True Then  'points of _Scans drawn

                ' The present scan's crosses are always red; other scans use their own DrawColor.
                If Pos = prscan Then

                    'parent
                    PunktMarke = New Pen(Color.Red, MyParent._Draw_Settings.Point_Line_Width)
                Else
                    PunktMarke = New Pen(MyParent._Scans(Pos).DrawColor, MyParent._Draw_Settings.Point_Line_Width)
                End If

                With MyParent._Scans(Pos)

                    For Zähler As Integer = 0 To .Count - 1
                        c1 = Xstr(.XPoint(Zähler), Pos)
                        ' The same series choice as DrawGraph2: smoothed or raw, extinction or
                        ' transmission, chosen by Glätten and ShowExtinction.
                        If Glätten = True Then
                            If MyParent._Draw_Settings.ShowExtinction = True Then c2 = Ystr(.GPoint(Zähler), Pos) Else c2 = Ystr(.TGPoint(Zähler), Pos)
                        Else
                            If MyParent._Draw_Settings.ShowExtinction = True Then c2 = Ystr(.EPoint(Zähler), Pos) Else c2 = Ystr(.TPoint(Zähler), Pos)
                        End If

                        ' Two diagonals through the point form an X that is 2 * PunktLänge + 1
                        ' pixels wide; rows grow downward, so +PunktLänge is below the point.
                        btGR.DrawLine(PunktMarke, c1 - PunktLänge, c2 + PunktLänge, c1 + PunktLänge, c2 - PunktLänge)
                        btGR.DrawLine(PunktMarke, c1 - PunktLänge, c2 - PunktLänge, c1 + PunktLänge, c2 + PunktLänge)
                    Next
                End With

            End If
            ' Called even when point display is off, so the curve is drawn whatever Draw_Points
            ' says.
            DrawGraph2(Pos)

        Catch ex As Exception
            WriteError("Sub DrawPoints, Pos = " & Pos, ex)

        Finally
            If PunktMarke IsNot Nothing Then PunktMarke.Dispose() : PunktMarke = Nothing
            c1 = 0
            c2 = 0
        End Try

    End Sub

#Region "Draw Graph"

    ''' <summary>
    ''' Draws one scan's curve and, for the present scan, its overlays: integral shading before the
    ''' line, then peak and valley marks, zero line, labels with their connecting lines, and Gauss
    ''' fits. It also refreshes the per-scan switches that other routines read.
    ''' </summary>
    Private Sub DrawGraph2(ByVal pos As Integer)

        Dim GraphPen As Pen = Nothing
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0

        'Automatisches Zeichnen von Grafiken im Zeichenfenster

        prscan = MyParent._Scan_Values.PresentScan

        ' Switches are set in a separate Try so a failure here is logged on its own and the curve
        ' is still attempted below.
        Try

            With MyParent._Scans(pos)


                If .Smooth > 0 Then
                    Glätten = True
                Else
                    Glätten = False
                End If

                If .Peak_marks > 0 Then
                    PeakMarken = True
                Else
                    PeakMarken = False
                End If

                If .Valley_marks > 0 Then
                    ValleyMarken = True
                Else
                    ValleyMarken = False
                End If


                'CExit if absorption or Transmission does not fit
                If .PeakCount > 0 Then
                    ' VB evaluates this as (ShowExtinction = MeasuredAsAbsorption) = False, so
                    ' marks are switched off when the display mode differs from the mode the first
                    ' peak was measured in; both peak and valley marks follow Peaks(0) here.
                    If MyParent._Draw_Settings.ShowExtinction = .Peaks(0).MeasuredAsAbsorption = False Then PeakMarken = False
                End If
                If .ValleyCount > 0 Then
                    If MyParent._Draw_Settings.ShowExtinction = .Peaks(0).MeasuredAsAbsorption = False Then ValleyMarken = False
                End If

            End With
        Catch ex As Exception
            WriteError("Sub DrawGraph2, Exception 1, Pos = " & pos, ex)
        End Try
        Try

            With MyParent._Scans(pos)

                Dim LineWidth As Single = 1
                ' The present scan uses Present_Scan_Color, and gets width 2 when thick lines are
                ' on and scans are not overwritten; the others keep width 1 in their DrawColor.
                If pos = prscan Then
                    'if DrawThickline = true then pen width 2, other scans keep pen width 1
                    If MyParent._Draw_Settings.Draw_Thick_Line = True And MyParent._Scan_Settings.Overwrite_Scans = False Then LineWidth += 1


                    GraphPen = New Pen(MyParent._Scan_Settings.Present_Scan_Color, LineWidth)
                Else

                    GraphPen = New Pen(.DrawColor, LineWidth)
                End If


                ' Shading is drawn before the curve so the line stays visible on top of the gray
                ' fill.
                If .IntegralCount > 0 Then
                    SetIntegralShadow(pos)
                End If

                Dim Zähler As Integer = 0
                Dim xalt As Integer = 0
                Dim yalt As Integer = 0


                ' First point calculated to Start drawing Lines

                xalt = Xstr(.XPoint(0), pos)

                ' The first point is converted separately so each loop pass can draw from the
                ' previous pixel to the current one.
                If Glätten = True Then
                    If MyParent._Draw_Settings.ShowExtinction = True Then yalt = Ystr(.GPoint(0), pos) Else yalt = Ystr(.TGPoint(0), pos)
                Else
                    If MyParent._Draw_Settings.ShowExtinction = True Then yalt = Ystr(.EPoint(0), pos) Else yalt = Ystr(.TPoint(0), pos)
                End If

                For Zähler = 1 To .Count - 1
                    x2 = Xstr(.XPoint(Zähler), pos)
                    If Glätten = True Then
                        If MyParent._Draw_Settings.ShowExtinction = True Then y2 = Ystr(.GPoint(Zähler), pos) Else y2 = Ystr(.TGPoint(Zähler), pos)
                    Else
                        If MyParent._Draw_Settings.ShowExtinction = True Then y2 = Ystr(.EPoint(Zähler), pos) Else y2 = Ystr(.TPoint(Zähler), pos)
                    End If
                    ' A segment is drawn only when its start point lies inside the plot rectangle;
                    ' its end point is not checked, so the segment that crosses out of the area is
                    ' still drawn in full.
                    If xalt >= MarginX And xalt <= (MarginX + Breite) AndAlso (yalt >= MarginY And yalt <= (MarginY + Höhe)) Then
                        btGR.DrawLine(GraphPen, xalt, yalt, x2, y2)
                    End If
                    xalt = x2
                    yalt = y2
                Next

                ' Zero line and Gauss display come from the global draw settings at each call,
                ' unlike the peak and valley switches, which come from the scan.
                NullZeichnen = MyParent._Draw_Settings.Draw_Zero_Line
                UseGauss = MyParent._Draw_Settings.Draw_Gauss

                If PeakMarken = True Then SetPeakMarks(pos)

                If ValleyMarken = True Then SetValleyMarks(pos)

                If NullZeichnen = True And .Null_Is_Calculated = True Then SetZeroLine(pos)

                ' Labels and the lines to fixed positions are drawn whenever the scan has labels;
                ' lines to peak marks also need matching display mode and Peak_Descriptions on.
                If .Labels.Length > 0 Then
                    SetLabels(pos)
                    SetFixedLabelLines(pos)
                    If .PeakCount > 0 AndAlso (MyParent._Draw_Settings.ShowExtinction = .Peaks(0).MeasuredAsAbsorption And MyParent._Scans(pos).Peak_Descriptions = True) Then
                        SetPeakLabelLines(pos)
                    End If
                End If
                If UseGauss = True Then DrawGauss(pos)


                ' Runs after every single scan is drawn, so the HasSavedPeaks flag is cleared on
                ' all scans each time and IsBusy is released.
                ResetPeakLabels()
                MyParent._Software.IsBusy = False

            End With

        Catch ex As Exception
            WriteError("Sub DrawGraph2, Exception 2, Pos = " & pos, ex)

        Finally
            If GraphPen IsNot Nothing Then GraphPen.Dispose() : GraphPen = Nothing
            x2 = 0
            y2 = 0
        End Try


    End Sub


    ''' <summary>
    ''' Overlays, for the present scan only, a two-sided Gauss fit on each peak with positive
    ''' sigmas: GaussF1 and GaussS1 left of the peak's maximum index, GaussF2 and GaussS2 from it
    ''' onward, lifted by the zero line when one is calculated. Peaks narrower than 300 also get a
    ''' black half-width line.
    ''' </summary>
    Private Sub DrawGauss(ByVal Pos As Integer)

        Dim prow As Integer = MyParent._Scan_Values.PresentScan

        Try
            If prow = Pos Then

                Using GaussPen As New Pen(Color.Yellow)
                    Dim w As Integer = 0
                    Dim Zähler As Integer = 0
                    Dim PunktX As Double = 0.0

                    Dim MaximumX As Double = 0.0
                    Dim GaussF1 As Double = 0.0    'Skalierungsfaktor für Elemente links und rechts des Maximums
                    Dim GaussF2 As Double = 0.0    'wegen des Anstock's
                    Dim GaussS1 As Double = 0.0    'Sigma (Streuung)
                    Dim GaussS2 As Double = 0.0
                    Dim NullF As Double = 0.0       'Faktor, um die "alte" Y-Koordinate zu finden (siehe unten)
                    Dim LastIndex As Integer = 0
                    Dim Y_neu As Double = 0.0       'Y-Koordinate temporär

                    Dim Z_yplus As Double = 0.0    'FWHM von y_max - y_plus und y_max - y_minus
                    Dim Z_yminus As Double = 0.0
                    Dim coz_x_plus As Integer = 0  'x, y plus in Pixel
                    Dim coz_x_minus As Integer = 0
                    Dim coz_y_plus As Integer = 0
                    Dim coz_y_minus As Integer = 0

                    With MyParent._Scans(Pos)
                        ' The curve runs from index 16 to Count - 16, leaving out the first 16 and
                        ' the last 15 points; with fewer than 32 points the loop body never runs.
                        LastIndex = .Count - 16

                        For w = 0 To .PeakCount - 1

                            MaximumX = .Peaks(w).MaximumXValue 'Maximum
                            GaussF1 = .Peaks(w).GaussF1
                            GaussF2 = .Peaks(w).GaussF2
                            GaussS1 = .Peaks(w).GaussS1
                            GaussS2 = .Peaks(w).GaussS2
                            ' A zero or negative sigma would make the exponent divide by zero, so
                            ' such peaks are skipped entirely.
                            If GaussS1 > 0.0 And GaussS2 > 0.0 Then
                                If .Null_Is_Calculated = True Then
                                    NullF = .ZPoint(16) 'bugfixing
                                Else
                                    NullF = 0.0
                                End If

                                ' The start pixel is computed at index 16 so the first loop pass
                                ' has a previous point to draw from.
                                PunktX = .XPoint(16)
                                '"Winkel" des Maximums!
                                Y_neu = (GaussF1 * Math.Exp(-((PunktX - MaximumX) ^ 2) / (2 * (GaussS1 ^ 2))))
                                ' Y values follow F * exp(-(x - m)^2 / (2 s^2)). Example: one
                                ' sigma from the maximum gives about 0.607 * F, plus the zero-line
                                ' value at that index.
                                Y_neu += NullF

                                coz_x_minus = Xstr(.XPoint(16), Pos)
                                coz_y_minus = Ystr(Y_neu, Pos)

                                For Zähler = 16 To LastIndex 'left and right of maximum
                                    If .Null_Is_Calculated = True Then
                                        NullF = .ZPoint(Zähler) 'bugfixing
                                    Else
                                        NullF = 0.0
                                    End If

                                    PunktX = .XPoint(Zähler)
                                    ' The index test picks which half of the fit applies; the
                                    ' maximum index itself uses the right-hand parameters.
                                    If Zähler < .Peaks(w).MaximumValueIndex Then
                                        Y_neu = (GaussF1 * Math.Exp(-((PunktX - MaximumX) ^ 2) / (2 * (GaussS1 ^ 2))))
                                    End If

                                    If Zähler >= .Peaks(w).MaximumValueIndex Then
                                        Y_neu = (GaussF2 * Math.Exp(-((PunktX - MaximumX) ^ 2) / (2 * (GaussS2 ^ 2))))

                                    End If
                                    Y_neu += NullF
                                    coz_x_plus = Xstr(.XPoint(Zähler), Pos)
                                    coz_y_plus = Ystr(Y_neu, Pos)


                                    ' The pen is reset to yellow each pass because the half-width
                                    ' line below turns it black for the rest of the current peak.
                                    GaussPen.Color = Color.Yellow
                                    ' Segments are drawn only where the curve rises more than
                                    ' 0.001 above the baseline, but the start pixel still
                                    ' advances, so the fit appears only near its peak.
                                    If Y_neu > NullF + 0.001 Then
                                        btGR.DrawLine(GaussPen, coz_x_minus, coz_y_minus, coz_x_plus, coz_y_plus)
                                    End If
                                    coz_x_minus = coz_x_plus
                                    coz_y_minus = coz_y_plus
                                Next

                                ' The half-width line joins the points at HWIndexL and HWIndexR at
                                ' HalfHeight. With a zero line each end is shifted by the
                                ' zero-line difference between that index and the maximum index,
                                ' so the line follows the sloping baseline.
                                If .Peaks(w).Width < 300.0 Then
                                    Z_yplus = .Peaks(w).HalfHeight
                                    Z_yminus = .Peaks(w).HalfHeight
                                    If .Null_Is_Calculated = True Then
                                        Z_yplus += .ZPoint(.Peaks(w).HWIndexL) 'left
                                        Z_yminus += .ZPoint(.Peaks(w).HWIndexR) 'right
                                        Z_yplus -= .ZPoint(.Peaks(w).MaximumValueIndex)
                                        Z_yminus -= .ZPoint(.Peaks(w).MaximumValueIndex)
                                    End If
                                    coz_x_minus = Xstr(.XPoint(.Peaks(w).HWIndexL), Pos)
                                    coz_x_plus = Xstr(.XPoint(.Peaks(w).HWIndexR), Pos)
                                    coz_y_minus = Ystr(Z_yplus, Pos)
                                    coz_y_plus = Ystr(Z_yminus, Pos)
                                    GaussPen.Color = Color.Black
                                    btGR.DrawLine(GaussPen, coz_x_minus, coz_y_minus, coz_x_plus, coz_y_plus)
                                End If
                            End If
                        Next
                    End With

                End Using

            End If

        Catch ex As Exception
            WriteError("Sub DrawGauss, Exception 1, Pos = " & Pos, ex)

        End Try
    End Sub


    ''' <summary>
    ''' Draws black marks for the present scan's non-deleted peaks: a post with a rightward flag at
    ''' the left boundary, a mirrored one at the right boundary, and a T above the maximum.
    ''' Small_Symbols picks the compact sizes.
    ''' </summary>
    Private Sub SetPeakMarks(ByVal Pos As Integer)

        prscan = MyParent._Scan_Values.PresentScan

        Dim LeftMaxPoint As New Point
        Dim RightMaxPoint As New Point
        Dim Row As Integer = 0
        Dim SmallPeaks As Boolean = MyParent._Scan_Settings.Small_Symbols

        Dim leftY As Single = 0.0F
        Dim leftX As Single = 0.0F

        Try
            Using PeakMarkPen As New Pen(Color.Black, 1)

                ' Marks belong only to the present scan even though DrawGraph2 calls this for
                ' every scan whose peak marks are enabled.
                If prscan = Pos Then


                    With MyParent._Scans(Pos)
                        If .PeakCount > 0 Then
                            For Row = 0 To .PeakCount - 1 ' zeichnet die Marken für Peaks
                                If .Peaks(Row).Deleted = False Then
                                    ' Offsets are subtracted because pixel rows grow downward, so
                                    ' each symbol starts 2 pixels above its point and rises from
                                    ' there.
                                    leftX = Xstr(.Peaks(Row).LeftXValue, Pos)
                                    leftY = Ystr(.Peaks(Row).LeftYValue, Pos)
                                    If SmallPeaks Then
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 2, leftX, leftY - 7) ' |- left Peak Symbol
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 5, leftX + 3, leftY - 5)
                                    Else
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 2, leftX, leftY - 13) ' |- left Peak Symbol
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 8, leftX + 6, leftY - 8)
                                    End If

                                    LeftMaxPoint.X = CInt(leftX)
                                    LeftMaxPoint.Y = CInt(leftY)

                                    leftX = Xstr(.Peaks(Row).RightXValue, Pos)
                                    leftY = Ystr(.Peaks(Row).RightYValue, Pos)
                                    If SmallPeaks = True Then
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 2, leftX, leftY - 7) ' -| Right Peak Symbol
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 5, leftX - 3, leftY - 5)
                                    Else
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 2, leftX, leftY - 13) ' -| Right Peak Symbol
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 8, leftX - 6, leftY - 8)
                                    End If

                                    RightMaxPoint.X = CInt(leftX)
                                    RightMaxPoint.Y = CInt(leftY)

                                    ' The T over the maximum is taller than the boundary marks (9
                                    ' against 7 small, 15 against 13 large) so it stands above
                                    ' them.
                                    leftX = Xstr(.Peaks(Row).MaximumXValue, Pos)
                                    leftY = Ystr(.Peaks(Row).MaximumYValue, Pos)

                                    If SmallPeaks = True Then
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 2, leftX, leftY - 9) ' T Top Line;

                                        btGR.DrawLine(PeakMarkPen, leftX - 3, leftY - 9, leftX + 3, leftY - 9)
                                    Else
                                        btGR.DrawLine(PeakMarkPen, leftX, leftY - 2, leftX, leftY - 15) ' T Top Line;

                                        btGR.DrawLine(PeakMarkPen, leftX - 5, leftY - 15, leftX + 5, leftY - 15)
                                    End If

                                End If
                            Next Row ' next Peak
                        End If
                    End With
                End If
            End Using  'PeakMarkPen

        Catch ex As Exception
            WriteError("Sub SetPeakMarks", ex)

        Finally

            LeftMaxPoint = Nothing
            RightMaxPoint = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Draws the present scan's valley marks in blue, mirroring SetPeakMarks below the points:
    ''' boundary posts with inward flags and an upside-down T under each minimum.
    ''' </summary>
    Private Sub SetValleyMarks(ByVal Pos As Integer)

        prscan = MyParent._Scan_Values.PresentScan
        Dim Row As Integer = 0
        Dim SmallPeaks As Boolean = MyParent._Scan_Settings.Small_Symbols
        Dim leftY As Single = 0.0F
        Dim leftX As Single = 0.0F
        Try

            Using ValleyMarkPen As New Pen(Color.Black, 1)

                If Pos = prscan Then
                    prscan = MyParent._Scan_Values.PresentScan

                    ' The pen is created black and then recoloured blue, so valley marks are told
                    ' apart from peak marks by colour as well as direction.
                    ValleyMarkPen.Color = Color.Blue

                    With MyParent._Scans(Pos)
                        If .ValleyCount > 0 Then
                            For Row = 0 To .ValleyCount - 1 ' zeichnet die Marken für Valleys
                                If .Valleys(Row).Deleted = False Then
                                    ' Offsets are added here, so every valley symbol hangs 2
                                    ' pixels below its point.
                                    leftX = Xstr(.Valleys(Row).LeftXValue, Pos)
                                    leftY = Ystr(.Valleys(Row).LeftYValue, Pos)
                                    If SmallPeaks Then
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 2, leftX, leftY + 9) ' |- left Valley Symbol
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 5, leftX + 3, leftY + 5)
                                    Else
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 2, leftX, leftY + 15) ' |- left Valley Symbol
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 8, leftX + 6, leftY + 8)
                                    End If

                                    leftX = Xstr(.Valleys(Row).RightXValue, Pos)
                                    leftY = Ystr(.Valleys(Row).RightYValue, Pos)
                                    If SmallPeaks Then
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 2, leftX, leftY + 9) ' -| Right Valley Symbol
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 5, leftX - 3, leftY + 5)
                                    Else
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 2, leftX, leftY + 15) ' -| Right Valley Symbol
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 8, leftX - 6, leftY + 8)
                                    End If
                                    leftX = Xstr(.Valleys(Row).MinimumXValue, Pos)
                                    leftY = Ystr(.Valleys(Row).MinimumYValue, Pos)

                                    If SmallPeaks Then
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 2, leftX, leftY + 9) ' T Bottom Line;
                                        btGR.DrawLine(ValleyMarkPen, leftX - 3, leftY + 9, leftX + 3, leftY + 9)
                                    Else
                                        btGR.DrawLine(ValleyMarkPen, leftX, leftY + 2, leftX, leftY + 15) ' T Bottom Line;
                                        btGR.DrawLine(ValleyMarkPen, leftX - 5, leftY + 15, leftX + 5, leftY + 15)
                                    End If
                                End If
                            Next Row
                        End If
                    End With
                End If
            End Using
        Catch ex As Exception
            WriteError("Sub SetValleyMarks", ex)

        End Try

    End Sub

    'Zeichnen der Null-Linie 
    'Wie wird der Nulllinien Kasten gezeichnet?
    Private Sub SetZeroLine(ByVal Pos As Integer)

        ' Present scan only; prscan is the value last set by DrawGraph2. The upper bound below is
        ' read outside the Try, so a missing ZeroLinePoints array throws into DrawGraph2, which
        ' logs it.
        If Not Pos = prscan Then Exit Sub
        Dim ZeroLineCount As Integer = MyParent._Scans(Pos).ZeroLinePoints.X.GetUpperBound(0)
        Dim Zähler As Integer = 0
        Dim lastx As Single = 0.0F
        Dim lasty As Single = 0.0F
        Dim x2 As Single = 0.0F
        Dim y2 As Single = 0.0F

        Try

            Using ZeroMarkPen As New Pen(Color.Blue, MyParent._Draw_Settings.Graph_Line_Width)
                Using NullLinie As New Pen(Color.Green, MyParent._Draw_Settings.Graph_Line_Width)
                    With MyParent._Scans(Pos)

                        ' An upper bound above 0 means at least two support points; a single point
                        ' draws neither the squares nor the computed zero line.
                        If ZeroLineCount > 0 Then ' Zeichnet zuerst die Marken für die Nullpunkte
                            For Zähler = 0 To ZeroLineCount ' Loop through all ZeroLine points
                                lastx = Xstr(.ZeroLinePoints.X(Zähler), Pos)
                                lasty = Ystr(.ZeroLinePoints.Y(Zähler), Pos)
                                ' Each support point gets a 5-pixel blue square, but only when it
                                ' lies strictly inside the plot horizontally; the vertical
                                ' position is not checked.
                                If lastx > MarginX And lastx < (Breite + MarginX) Then 'test if lastx between Xmin and Xmax
                                    btGR.DrawLine(ZeroMarkPen, lastx - 2, lasty + 2, lastx + 2, lasty + 2)
                                    btGR.DrawLine(ZeroMarkPen, lastx - 2, lasty - 2, lastx + 2, lasty - 2)
                                    btGR.DrawLine(ZeroMarkPen, lastx - 2, lasty + 2, lastx - 2, lasty - 2)
                                    btGR.DrawLine(ZeroMarkPen, lastx + 2, lasty + 2, lastx + 2, lasty - 2)
                                End If
                            Next
                            ' The green line runs through ZPoint for every measurement point, the
                            ' zero line computed from the supports, across the full scan range.
                            lastx = Xstr(.XPoint(0), Pos)
                            lasty = Ystr(.ZPoint(0), Pos)

                            For Zähler = 1 To .Count - 1 ' Loop through all measurement points

                                x2 = Xstr(.XPoint(Zähler), Pos)
                                y2 = Ystr(.ZPoint(Zähler), Pos)
                                btGR.DrawLine(NullLinie, lastx, lasty, x2, y2)
                                lastx = x2
                                lasty = y2
                            Next
                        End If
                    End With
                End Using
            End Using

        Catch ex As Exception
            WriteError("Sub SetZeroLine, Pos = " & Pos.ToString(CI), ex)


        End Try

    End Sub

    ''' <summary>
    ''' Marks one zero-line support point of the present scan in gray on the image left by
    ''' ClearImage and joins it to the point from the previous call. Index 0 instead gets a
    ''' horizontal line from the scan's first X value at the point's height.
    ''' </summary>
    Friend Sub SetPointGrey(ByVal Stützpunkt As Integer)
        Dim lastx As Single = 0.0F
        Dim lasty As Single = 0.0F
        Dim Px As Single = 0.0F
        Dim Py As Single = 0.0F

        Try

            Using ZeroMarkPen2 As New Pen(Color.Gray, 1)
                With MyParent._Scans(prscan)

                    lastx = Xstr(.ZeroLinePoints.X(Stützpunkt), prscan)
                    lasty = Ystr(.ZeroLinePoints.Y(Stützpunkt), prscan)

                    ' The square is clipped horizontally only, as in SetZeroLine; the connecting
                    ' lines below are drawn either way.
                    If lastx > MarginX And lastx < (Breite + MarginX) Then
                        btGR.DrawLine(ZeroMarkPen2, lastx - 2, lasty + 2, lastx + 2, lasty + 2)
                        btGR.DrawLine(ZeroMarkPen2, lastx - 2, lasty - 2, lastx + 2, lasty - 2)
                        btGR.DrawLine(ZeroMarkPen2, lastx - 2, lasty + 2, lastx - 2, lasty - 2)
                        btGR.DrawLine(ZeroMarkPen2, lastx + 2, lasty + 2, lastx + 2, lasty - 2)
                    End If

                    ' OldX and OldY hold the previous call's point, so calls must come in point
                    ' order to join consecutive points.
                    If Stützpunkt > 0 Then
                        Px = Xstr(OldX, prscan)
                        Py = Ystr(OldY, prscan)
                        btGR.DrawLine(ZeroMarkPen2, Px, Py, lastx, lasty)
                    End If

                    ' For the first support there is no previous point, so the line is drawn level
                    ' from the start of the scan, showing the baseline as flat up to it.
                    If Stützpunkt = 0 Then
                        Px = Xstr(.XPoint(0), prscan)
                        btGR.DrawLine(ZeroMarkPen2, Px, lasty, lastx, lasty)
                    End If

                    OldX = .ZeroLinePoints.X(Stützpunkt)
                    OldY = .ZeroLinePoints.Y(Stützpunkt)
                End With

            End Using

        Catch ex As Exception
            WriteError("Sub SetPointGrey, Stützpunkt = " & Stützpunkt.ToString(CI), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Draws every label of one scan. User labels (negative PeakIndex) use their own colour and are
    ''' always drawn; peak labels use the scan colour, are skipped when their peak is deleted, and
    ''' appear only with Peak_Descriptions on. Peak labels pushed off-image are moved next to their
    ''' peak and posY is updated.
    ''' </summary>
    Private Sub SetLabels(ByVal Pos As Integer)

        Dim LabelWidth As Single = 0.0F
        Dim LabelHeight As Single = 0.0F
        Dim row As Integer = 0
        Dim LPos As New PointF(0.0F, 0.0F)
        Dim LabelColor As New Color

        Try

            ' An index beyond the array returns quietly instead of throwing, since labels may be
            ' asked for a scan that no longer exists.
            If Pos > MyParent._Scans.GetUpperBound(0) Then Exit Sub
            Dim Scan As frmUVIS.Scan = MyParent._Scans(Pos)

            If Scan.Labels.Length > 0 Then
                Dim CorrectAbsorptionTransmission As Boolean = False
                ' The first label's MeasuredAsAbsorption decides for all labels whether their
                ' stored Y belongs to the other display mode and needs the alternate Abs or Tr
                ' map.
                If MyParent._Draw_Settings.ShowExtinction <> Scan.Labels(0).MeasuredAsAbsorption Then CorrectAbsorptionTransmission = True
                'COnvert stored points to drawing coordinates
                Dim Peak_Deleted As Boolean = False
                For row = 0 To Scan.Labels.GetUpperBound(0)


                    With Scan.Labels(row)
                        Peak_Deleted = False
                        ' Deletion is looked up only when the scan has a Peaks array; without one,
                        ' a peak label counts as not deleted.
                        If .PeakIndex < 0 Then 'Set Labelcolor to the label's own color if Labels are generated by user
                            LabelColor = .Color
                        Else 'Set LabelColor bezug to Scan Drawcolor if generated by PeakMark
                            LabelColor = Scan.DrawColor
                            If Scan.Peaks IsNot Nothing Then Peak_Deleted = Scan.Peaks(.PeakIndex).Deleted
                        End If
                        Using TText As New SolidBrush(LabelColor)
                            If .Font IsNot Nothing Then

                                ' When measuring with the label's font throws, the font is rebuilt
                                ' from its name, size and style and stored back on the label
                                ' before measuring again.
                                Try
                                    LabelWidth = btGR.MeasureString(.Text, .Font).Width
                                    LabelHeight = btGR.MeasureString(.Text, .Font).Height

                                Catch ex As Exception
                                    Dim size As Single = .Font.Size
                                    Dim style As FontStyle = .Font.Style
                                    Dim StyleName As String = .Font.Name

                                    'now bold is woring!
                                    .Font = New Font(StyleName, size, style)
                                    LabelWidth = btGR.MeasureString(.Text, .Font).Width
                                    LabelHeight = btGR.MeasureString(.Text, .Font).Height
                                    style = FontStyle.Regular

                                End Try


                                If Peak_Deleted = False Then


                                    'if peak is deleted do no drawings!
                                    LPos.X = Xstr(.posX, Pos)

                                    ' User labels pass -99 as peak index, so the Y_Multiplicator
                                    ' is ignored unless Use_Factor is set. A label stored in
                                    ' transmission mode but shown in extinction goes through
                                    ' YstrTr, and the reverse through YstrAbs.
                                    If .PeakIndex < 0 Then 'If label is generated by user
                                        If MyParent._Draw_Settings.ShowExtinction = True Then
                                            If CorrectAbsorptionTransmission = True Then
                                                LPos.Y = YstrTr(.posY, Pos, -99)
                                            Else
                                                LPos.Y = Ystr(.posY, Pos, -99)
                                            End If


                                        Else
                                            If CorrectAbsorptionTransmission = True Then
                                                LPos.Y = YstrAbs(.posY, Pos, -99)
                                            Else
                                                LPos.Y = Ystr(.posY, Pos, -99)

                                            End If
                                        End If
                                    Else 'default
                                        ' Without a Peaks array, peak labels keep the X pixel but
                                        ' leave Y at its previous value; positioning waits until
                                        ' peaks exist.
                                        If Scan.Peaks Is Nothing = False Then 'When export of Labels in SLA file and import
                                            ' Peak labels pass their real index, so the scan's
                                            ' Y_Multiplicator applies as for the curve itself.
                                            LPos.Y = Ystr(.posY, Pos, .PeakIndex)

                                            'If only X or Y because label is set or moved out of image
                                            If LPos.X > 0 And LPos.X < Bld.Image.Width AndAlso (LPos.Y < 0 Or LPos.Y > Bld.Image.Height) AndAlso .PeakIndex > -1 Then
                                                'First set new YPosition
                                                Dim PeakYY As Single = Ystr(Scan.Peaks(.PeakIndex).MaximumYValue, Pos)
                                                ' A label inside horizontally but outside vertically
                                                ' is put 42 pixels above the peak's maximum, leaving
                                                ' room for its text, or 42 below when that would
                                                ' come within text size plus 11 pixels of the top.
                                                ' Example: peak at row 200 with height 15 gives 143;
                                                ' peak at row 50 gives -7, too high, so 92.
                                                If .Vertical = True Then
                                                    LPos.Y = PeakYY - LabelWidth - 42
                                                    If LPos.Y < LabelWidth + 11 Then LPos.Y = PeakYY + 42 'else place under line
                                                Else
                                                    LPos.Y = PeakYY - LabelHeight - 42
                                                    If LPos.Y < LabelHeight + 11 Then LPos.Y = PeakYY + 42
                                                End If

                                                ' The new pixel row is turned back into a data value
                                                ' and stored in posY, so later redraws start from
                                                ' the corrected place.
                                                Dim newY As Double = invYstr(LPos.Y, Pos)
                                                'call up new Labelpos if moved
                                                .posY = newY
                                            End If
                                            ' The same placement when the label is inside
                                            ' vertically but outside horizontally; only Y is
                                            ' changed and X stays outside the image.
                                            If LPos.Y > 0 And LPos.Y < Bld.Image.Height AndAlso (LPos.X < 0 Or LPos.X > Bld.Image.Width) AndAlso .PeakIndex > -1 Then
                                                'First set new YPosition
                                                Dim PeakYY As Single = Ystr(Scan.Peaks(.PeakIndex).MaximumYValue, Pos)
                                                If .Vertical = True Then
                                                    LPos.Y = PeakYY - LabelWidth - 42
                                                    If LPos.Y < LabelWidth + 11 Then LPos.Y = PeakYY + 42 'else place under line
                                                Else
                                                    LPos.Y = PeakYY - LabelHeight - 42
                                                    If LPos.Y < LabelHeight + 11 Then LPos.Y = PeakYY + 42
                                                End If

                                                Dim newY As Double = invYstr(LPos.Y, Pos)
                                                'call up new Labelpos if moved
                                                .posY = newY
                                            End If

                                        Else
                                            'nothing and wait for M_Test_All to display labels afterwards!

                                        End If

                                    End If
                                    If .PeakIndex < 0 Then
                                        If .Vertical = True Then
                                            ' DirectionVertical draws the text rotated, which is
                                            ' why the vertical case above reserves the text width
                                            ' instead of its height.
                                            Using Frm As New System.Drawing.StringFormat
                                                Frm.FormatFlags = System.Drawing.StringFormatFlags.DirectionVertical
                                                btGR.DrawString(.Text, .Font, TText, LPos, Frm)
                                            End Using
                                        Else
                                            btGR.DrawString(.Text, .Font, TText, LPos)
                                        End If
                                    ElseIf MyParent._Scans(Pos).Peak_Descriptions = True Then

                                        If .Vertical = True Then 'permit PeakLabels to show as well
                                            Using Frm As New System.Drawing.StringFormat
                                                Frm.FormatFlags = System.Drawing.StringFormatFlags.DirectionVertical
                                                btGR.DrawString(.Text, .Font, TText, LPos, Frm)
                                            End Using
                                        Else
                                            btGR.DrawString(.Text, .Font, TText, LPos)
                                        End If
                                    End If

                                End If
                            End If
                        End Using

                    End With ' Scan.label

                Next
            End If

        Catch ex As Exception
            WriteError("Sub SetLabels, Pos = " & Pos.ToString(CI), ex)
        Finally
            LPos = Nothing
            LabelColor = Nothing

        End Try


    End Sub

    ''' <summary>
    ''' Draws a black line from each non-deleted peak's maximum to its label. The off-image case is
    ''' placed with the same rules as SetLabels but kept local, and the line ends at the label edge
    ''' that faces the peak.
    ''' </summary>
    Private Sub SetPeakLabelLines(ByVal Pos As Integer)

        'draw Lines from Label to the corresponding PeakMark

        Dim row As Integer = 0
        Dim Peak_Deleted As Boolean = False
        Dim XX As New Single
        Dim LabelX As New Single
        Dim Y0 As New Single
        Dim LabelY As New Single

        Try
            Using PeakMarkLine As New Pen(Color.Black, 1)
                With MyParent._Scans(Pos)
                    If .Labels.Length > 0 Then
                        For row = 0 To .Labels.GetUpperBound(0)
                            With .Labels(row)
                                'get only those labels with peaks
                                Peak_Deleted = False

                                ' Only labels linked to a peak are considered; the peak's Deleted
                                ' flag is read without a null check on Peaks, since DrawGraph2
                                ' calls this only when PeakCount is above 0.
                                If .PeakIndex > -1 Then
                                    Peak_Deleted = MyParent._Scans(Pos).Peaks(.PeakIndex).Deleted
                                    If Peak_Deleted = False Then
                                        Dim LabelFontHeight As Single
                                        Dim LabelFontWidth As Single
                                        Dim LableFont As Font = .Font
                                        LabelFontWidth = btGR.MeasureString(.Text, LableFont).Width
                                        LabelFontHeight = btGR.MeasureString(.Text, LableFont).Height
                                        ' The line starts at the peak maximum in pixels and ends
                                        ' at the label position stored on the label, converted
                                        ' with the main maps.
                                        XX = Xstr(MyParent._Scans(Pos).Peaks(.PeakIndex).MaximumXValue, Pos)
                                        Y0 = Ystr(MyParent._Scans(Pos).Peaks(.PeakIndex).MaximumYValue, Pos)
                                        LabelX = Xstr(.posX, Pos)
                                        LabelY = Ystr(.posY, Pos)

                                        ' An off-image label is placed 40 pixels above or below
                                        ' the peak here, while SetLabels uses 42 for the text
                                        ' itself.
                                        If LabelX > 0 And LabelX < Bld.Image.Width AndAlso (LabelY < 0 Or LabelY > Bld.Image.Height) Then
                                            If .Vertical = True Then
                                                LabelY = Y0 - LabelFontWidth - 42
                                                If LabelY < LabelFontWidth + 11 Then
                                                    'else place under line
                                                    LabelY = Y0 + 40
                                                Else
                                                    LabelY = Y0 - 40
                                                End If
                                            Else
                                                LabelY = Y0 - LabelFontHeight - 42
                                                If LabelY < LabelFontHeight + 11 Then
                                                    'else place under line
                                                    LabelY = Y0 + 40
                                                Else
                                                    LabelY = Y0 - 40
                                                End If
                                            End If

                                            ' Zeroing the size makes the end-point step below add
                                            ' only 2 pixels for a moved label.
                                            LabelFontWidth = 0
                                            LabelFontHeight = 0
                                        End If
                                        If LabelY > 0 And LabelY < Bld.Image.Height AndAlso (LabelX < 0 Or LabelX > Bld.Image.Width) Then
                                            If .Vertical = True Then
                                                LabelY = Y0 - LabelFontWidth - 42
                                                If LabelY < LabelFontWidth + 11 Then
                                                    'else place under line
                                                    LabelY = Y0 + 40
                                                Else
                                                    LabelY = Y0 - 40
                                                End If
                                            Else
                                                LabelY = Y0 - LabelFontHeight - 42
                                                If LabelY < LabelFontHeight + 11 Then
                                                    'else place under line
                                                    LabelY = Y0 + 40
                                                Else
                                                    LabelY = Y0 - 40
                                                End If
                                            End If

                                            LabelFontWidth = 0
                                            LabelFontHeight = 0
                                        End If

                                        ' A label above the peak gets the line to its lower edge,
                                        ' its text size plus 2 pixels below its top; a label below
                                        ' gets it 2 pixels above its top. Example: label at row
                                        ' 100 with height 15 over a peak at row 200 ends the line
                                        ' at row 117.
                                        If LabelY < Y0 Then
                                            If .Vertical = True Then
                                                LabelY = LabelY + LabelFontWidth + 2
                                            Else
                                                LabelY = LabelY + LabelFontHeight + 2
                                            End If
                                        Else
                                            LabelY = LabelY - 2
                                        End If
                                        ' The 7-pixel X offset moves the line end into the label's
                                        ' first characters instead of its left edge.
                                        btGR.DrawLine(PeakMarkLine, XX, Y0, LabelX + 7, LabelY)
                                    End If
                                End If
                            End With
                        Next
                    End If
                End With
            End Using
        Catch ex As Exception
            WriteError("Sub SetPeakLabelLines, Pos = " & Pos.ToString(CI), ex)


        End Try
    End Sub

    ''' <summary>
    ''' Like SetPeakLabelLines, but the line starts at the label's own FixedXPosition and
    ''' FixedYPosition instead of a peak maximum. It covers both user and peak labels that carry a
    ''' fixed point.
    ''' </summary>
    Private Sub SetFixedLabelLines(ByVal Pos As Integer)

        'draw Lines from Label to the corresponding PeakMark
        Dim row As Integer = 0

        Dim Peak_Deleted As Boolean = False

        Dim XX As New Single
        Dim LabelX As New Single
        Dim Y0 As New Single
        Dim LabelY As New Single

        Try

            Using PeakMarkLine As New Pen(Color.Black, 1)
                With MyParent._Scans(Pos)
                    If .Labels.Length > 0 Then
                        For row = 0 To .Labels.GetUpperBound(0)

                            With .Labels(row)
                                'get only those labels with peaks
                                Peak_Deleted = False
                                ' Deletion is looked up only for peak labels and only when a Peaks
                                ' array exists; user labels never count as deleted.
                                If .PeakIndex > -1 Then
                                    If MyParent._Scans(Pos).Peaks IsNot Nothing Then Peak_Deleted = MyParent._Scans(Pos).Peaks(.PeakIndex).Deleted

                                End If

                                ' A fixed position of -99 or below on either axis means the label
                                ' has no anchor, and no line is drawn.
                                If Peak_Deleted = False AndAlso (.FixedXPosition > -99 And .FixedYPosition > -99) Then

                                    Dim sizeW As Single = btGR.MeasureString(.Text, .Font).Width
                                    Dim sizeH As Single = btGR.MeasureString(.Text, .Font).Height

                                    ' The anchor is converted with the main maps, without the
                                    ' alternate Abs or Tr maps that SetLabels may use for user
                                    ' labels.
                                    XX = Xstr(.FixedXPosition, Pos)
                                    Y0 = Ystr(.FixedYPosition, Pos)
                                    LabelX = Xstr(.posX, Pos)
                                    LabelY = Ystr(.posY, Pos)

                                    'If marker out of visible area:
                                    If LabelX > 0 And LabelX < Bld.Image.Width AndAlso (LabelY < 0 Or LabelY > Bld.Image.Height) Then
                                        ' Same off-image placement and end-point rules as
                                        ' SetPeakLabelLines, measured from the anchor row Y0.
                                        If .Vertical = True Then
                                            LabelY = Y0 - sizeW - 42
                                            If LabelY < sizeW + 11 Then
                                                'else place under line
                                                LabelY = Y0 + 40
                                            Else
                                                LabelY = Y0 - 40
                                            End If
                                        Else
                                            LabelY = Y0 - sizeH - 42
                                            If LabelY < sizeH + 11 Then
                                                'else place under line
                                                LabelY = Y0 + 40
                                            Else
                                                LabelY = Y0 - 40
                                            End If
                                        End If

                                        sizeW = 0
                                        sizeH = 0
                                    End If
                                    If LabelY > 0 And LabelY < Bld.Image.Height AndAlso (LabelX < 0 Or LabelX > Bld.Image.Width) Then
                                        If .Vertical = True Then
                                            LabelY = Y0 - sizeW - 42
                                            If LabelY < sizeW + 11 Then
                                                'else place under line
                                                LabelY = Y0 + 40
                                            Else
                                                LabelY = Y0 - 40
                                            End If
                                        Else
                                            LabelY = Y0 - sizeH - 42
                                            If LabelY < sizeH + 11 Then
                                                'else place under line
                                                LabelY = Y0 + 40
                                            Else
                                                LabelY = Y0 - 40
                                            End If
                                        End If

                                        sizeW = 0
                                        sizeH = 0
                                    End If

                                    If LabelY < Y0 Then
                                        If .Vertical = True Then
                                            LabelY = LabelY + sizeW + 2
                                        Else
                                            LabelY = LabelY + sizeH + 2
                                        End If
                                    Else
                                        LabelY = LabelY - 2
                                    End If

                                    btGR.DrawLine(PeakMarkLine, XX, Y0, LabelX + 7, LabelY)

                                End If
                            End With

                        Next
                    End If
                End With
            End Using

        Catch ex As Exception
            WriteError("Sub SetFixedLabelLines, Pos = " & Pos.ToString(CI), ex)

        End Try

    End Sub

    ''' <summary>
    ''' Clears HasSavedPeaks on every scan, not just the one drawn; DrawGraph2 calls it after each
    ''' scan.
    ''' </summary>
    Private Sub ResetPeakLabels()

        Dim i As Integer
        Try
            i = 0

            For i = 0 To MyParent._Scans.GetUpperBound(0)

                MyParent._Scans(i).HasSavedPeaks = False

            Next

        Catch ex As Exception
            WriteError("Sub ResetPeakLabels", ex)
        End Try

    End Sub

#End Region 'Loading Spectrum

    ''' <summary>
    ''' Shades the areas of the present scan's integrals with 1-pixel vertical gray lines between
    ''' the baseline and the curve, at every data index from Left_Index_X to Right_Index_X.
    ''' </summary>
    Private Sub SetIntegralShadow(ByVal Pos As Integer)

        If (Pos <> prscan) Then
            Exit Sub
        End If

        Dim XPosA As Integer = 0
        Dim YPosA As Integer = 0
        Dim LeftIndex As Integer = 0
        Dim RightIndex As Integer = 0
        Dim YNull As Integer = 0
        Dim Zähler As Integer = 0
        Dim Zähler2 As Integer = 0
        Dim ShadoPen As Pen = Nothing

        With MyParent._Scans(Pos)
            ' Before the Try, only the first integral's negative left index is clamped to 0; the
            ' other integrals' indices are used as stored.
            If .Integrals(Zähler2).Left_Index_X < 0 Then
                .Integrals(Zähler2).Left_Index_X = 0
            End If

        End With

        Try

            ShadoPen = New Pen(Color.FromArgb(210, 210, 210), 1)
            With MyParent._Scans(Pos)
                For Zähler2 = 0 To .Integrals.GetUpperBound(0) ' Now data are sufficient
                    LeftIndex = .Integrals(Zähler2).Left_Index_X
                    RightIndex = .Integrals(Zähler2).Right_Index_X
                    For Zähler = LeftIndex To RightIndex
                        ' With a calculated zero line the shading starts at the zero-line value at
                        ' each index; otherwise it starts at data value 0.
                        If MyParent._Scans(Pos).Null_Is_Calculated = True Then
                            ' The -1 here and the +1 on the curve end pull both ends one pixel
                            ' inward when the curve lies above the baseline, so the zero line and
                            ' the curve stay visible over the gray.
                            YNull = Ystr(MyParent._Scans(Pos).ZPoint(Zähler), Pos) - 1
                        Else
                            YNull = Ystr(0.0, Pos)
                        End If
                        XPosA = Xstr(MyParent._Scans(Pos).XPoint(Zähler), Pos)
                        ' Same series choice as DrawGraph2, so the shading matches the curve on
                        ' screen.
                        If Glätten = True Then
                            If MyParent._Draw_Settings.ShowExtinction = True Then
                                YPosA = Ystr(MyParent._Scans(Pos).GPoint(Zähler), Pos) + 1
                            Else
                                YPosA = Ystr(MyParent._Scans(Pos).TGPoint(Zähler), Pos) + 1
                            End If

                        Else
                            If MyParent._Draw_Settings.ShowExtinction = True Then
                                YPosA = Ystr(MyParent._Scans(Pos).EPoint(Zähler), Pos) + 1
                            Else
                                YPosA = Ystr(MyParent._Scans(Pos).TPoint(Zähler), Pos) + 1
                            End If

                        End If
                        btGR.DrawLine(ShadoPen, XPosA, YNull, XPosA, YPosA)
                    Next
                Next
            End With
        Catch ex As Exception
            WriteError("Sub SetIntegralShadow, Pos = " & Pos.ToString(CI), ex)

        Finally
            If ShadoPen IsNot Nothing Then ShadoPen.Dispose() : ShadoPen = Nothing
            XPosA = 0
            YPosA = 0
            LeftIndex = 0
            RightIndex = 0
            Zähler = 0
            Zähler2 = 0
            YNull = 0
        End Try

    End Sub

#End Region 'Drawing Routine

    ''' <summary>
    ''' Converts an X data value of scan P to a pixel column, applying that scan's X_Shift. Example:
    ''' FaktorX 1.325, bX -495 and X 600 give 300. There is no Try, so an invalid index or a value
    ''' too large for CInt throws to the caller.
    ''' </summary>
    Friend Function Xstr(ByVal X As Double, ByVal P As Integer) As Integer

        Return CInt(((X + MyParent._Scans(P).X_Shift) * FaktorX) + bX)
    End Function

    ''' <summary>
    ''' Inverse of Xstr for tick labels and mouse positions; with FaktorX still 0 the double
    ''' division yields an infinite or NaN value instead of an exception. Example: pixel 300 gives
    ''' 600.
    ''' </summary>
    Friend Function invXstr(ByVal X As Double, ByVal P As Integer) As Double

        Try
            Return ((X - bX) / FaktorX) - MyParent._Scans(P).X_Shift
        Catch ex As Exception
            WriteError("Function invXstr, X = " & X.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Converts a Y value of scan P to a pixel row: (Y + Y_Shift) times ScalingFactor when
    ''' Use_Factor is set, else times Y_Multiplicator, then the main map. Example: Y 1 with
    ''' multiplier 1, FaktorY -165 and bY 365 gives row 200. A failure returns 0, the top edge.
    ''' </summary>
    Friend Function Ystr(ByVal Y As Double, ByVal P As Integer) As Integer

        Try
            With MyParent._Scans(P)
                If .Use_Factor = True Then
                    Return CInt(((Y + .Y_Shift) * .ScalingFactor * FaktorY) + bY)
                Else
                    Return CInt(((Y + .Y_Shift) * .Y_Multiplicator * FaktorY) + bY)
                End If

            End With
        Catch ex As Exception
            WriteError("Function Ystr, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Variant for labels: a negative PeakIndex drops the Y_Multiplicator (uses 1) unless
    ''' Use_Factor is set, so user labels keep their stored place when the curve is multiplied.
    ''' </summary>
    Private Function Ystr(ByVal Y As Double, ByVal P As Integer, ByVal PeakIndex As Integer) As Integer

        Dim faktor As Double

        Try
            With MyParent._Scans(P)
                faktor = .Y_Multiplicator
                If PeakIndex < 0 Then
                    faktor = 1
                End If
                If .Use_Factor = True Then
                    Return CInt(((Y + .Y_Shift) * .ScalingFactor * FaktorY) + bY)
                Else
                    Return CInt(((Y + .Y_Shift) * faktor * FaktorY) + bY)
                End If

            End With
        Catch ex As Exception
            WriteError("Function Ystr, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same formula as Ystr but on the map built from the EPoint range, used for labels stored in
    ''' the other display mode.
    ''' </summary>
    Private Function YstrAbs(ByVal Y As Double, ByVal P As Integer) As Integer

        Try
            With MyParent._Scans(P)
                If .Use_Factor = True Then
                    Return CInt(((Y + .Y_Shift) * .ScalingFactor * FaktorYAbs) + bYAbs)
                Else
                    Return CInt(((Y + .Y_Shift) * .Y_Multiplicator * FaktorYAbs) + bYAbs)
                End If

            End With
        Catch ex As Exception
            WriteError("Function YstrAbs, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Label variant of YstrAbs; a negative PeakIndex again drops the Y_Multiplicator unless
    ''' Use_Factor is set.
    ''' </summary>
    Private Function YstrAbs(ByVal Y As Double, ByVal P As Integer, ByVal PeakIndex As Integer) As Integer

        Dim faktor As Double

        Try
            With MyParent._Scans(P)
                faktor = .Y_Multiplicator
                If PeakIndex < 0 Then
                    faktor = 1
                End If
                If .Use_Factor = True Then
                    Return CInt(((Y + .Y_Shift) * .ScalingFactor * FaktorYAbs) + bYAbs)
                Else
                    Return CInt(((Y + .Y_Shift) * faktor * FaktorYAbs) + bYAbs)
                End If

            End With
        Catch ex As Exception
            WriteError("Function YstrAbs, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same formula as Ystr but on the map built from the TPoint range.
    ''' </summary>
    Private Function YstrTr(ByVal Y As Double, ByVal P As Integer) As Integer

        Try
            With MyParent._Scans(P)
                If .Use_Factor = True Then
                    Return CInt(((Y + .Y_Shift) * .ScalingFactor * FaktorYTr) + bYTr)
                Else
                    Return CInt(((Y + .Y_Shift) * .Y_Multiplicator * FaktorYTr) + bYTr)
                End If

            End With
        Catch ex As Exception
            WriteError("Function YstrTr, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Label variant of YstrTr, with the same PeakIndex rule as the other label variants.
    ''' </summary>
    Private Function YstrTr(ByVal Y As Double, ByVal P As Integer, ByVal PeakIndex As Integer) As Integer

        Dim faktor As Double

        Try
            With MyParent._Scans(P)
                faktor = .Y_Multiplicator
                If PeakIndex < 0 Then
                    faktor = 1
                End If
                If .Use_Factor = True Then
                    Return CInt(((Y + .Y_Shift) * .ScalingFactor * FaktorYTr) + bYTr)
                Else
                    Return CInt(((Y + .Y_Shift) * faktor * FaktorYTr) + bYTr)
                End If

            End With
        Catch ex As Exception
            WriteError("Function YstrTr, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Inverse of the two-argument Ystr, used for Y tick labels and for storing moved peak labels.
    ''' Example: row 200 with bY 365, FaktorY -165 and multiplier 1 gives 1. A failure returns 0.
    ''' </summary>
    Friend Function invYstr(ByVal Y As Double, ByVal P As Integer) As Double

        Try
            With MyParent._Scans(P)
                If .Use_Factor = True Then
                    Return ((Y - bY) / (.ScalingFactor * FaktorY)) - .Y_Shift
                Else
                    Return ((Y - bY) / (.Y_Multiplicator * FaktorY)) - .Y_Shift
                End If

            End With
        Catch ex As Exception
            WriteError("Function invYstr, Y = " & Y.ToString(CI) & ", P = " & P.ToString(CI), ex)
            Return 0
        End Try
    End Function

#End Region


End Class
