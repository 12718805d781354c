' Renders formula pictures for the form: every Draw method except DrawFrame clears the shared btgr
' surface to the default control color, calls DrawFrame for a two-tone border sized from
' GroupBox2, and then writes one formula from left to right in blue text. Layout is done by hand
' with a running x position mx, which each piece advances by its MeasureString width, usually less
' a few pixels so that a following subscript sits close. Main text uses font10 on the baseline my,
' subscripts use font8 five pixels lower, superscripts sit five pixels higher, and fontgreek
' glyphs sit three pixels higher. Fraction layouts keep a second x, mx1, as the shared left edge,
' lift the numerator 15 pixels, draw a black bar and put the denominator 30 pixels below the
' numerator. Each method catches any exception and passes it to WriteError with its own name, so a
' failure stops drawing partway and does not reach the caller.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a bevel from two outlines: Graustift traces the outer rectangle and Weisstift a second
    ''' set one pixel inward, except the white bottom edge, which lies one pixel below the gray one.
    ''' For a 100 by 50 GroupBox2, the gray lines run from x 0 to 99 and y 0 to 48, the white top
    ''' and left lines sit at y 1 and x 1, the white bottom is at y 49 and the white right is at x
    ''' 98.
    ''' </summary>
    Private Sub DrawFrame()
        Try
            btgr.DrawLine(Graustift, 0, 0, GroupBox2.Width - 1, 0)
            btgr.DrawLine(Graustift, 0, 0, 0, GroupBox2.Height - 2)
            btgr.DrawLine(Graustift, 0, GroupBox2.Height - 2, GroupBox2.Width - 1, GroupBox2.Height - 2)
            btgr.DrawLine(Graustift, GroupBox2.Width - 1, 0, GroupBox2.Width - 1, GroupBox2.Height - 2)

            btgr.DrawLine(Weisstift, 1, 1, GroupBox2.Width - 2, 1)
            btgr.DrawLine(Weisstift, 1, 1, 1, GroupBox2.Height - 3)
            btgr.DrawLine(Weisstift, 1, GroupBox2.Height - 1, GroupBox2.Width - 2, GroupBox2.Height - 1)
            btgr.DrawLine(Weisstift, GroupBox2.Width - 2, 0, GroupBox2.Width - 2, GroupBox2.Height - 3)
        Catch ex As Exception
            ' Errors are only logged, and the calling Draw method goes on writing its formula as
            ' if the frame had been drawn.
            WriteError("Sub DrawFrame", ex)
        End Try
    End Sub

    'Trübung
    Private Sub DrawTurbidity()
        Dim s As String
        Dim mx, my As Single
        Try
            ' The clear must come before DrawFrame, because in the reverse order it would wipe the
            ' border; it also removes whatever formula an earlier call left on btgr.
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            ' The formula starts ten pixels from the left, with its text origin 30 pixels down.
            mx = 10 : my = 30
            ' Only the label word is localized, through GetLangVal with the frmStandard and
            ' Truebung keys; the coefficient and the unit stay fixed text.
            s = "EBC " & MyParent._lang.GetLangVal("frmStandard", "Truebung") & " = 0,2536 * NTU"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
        Catch ex As Exception
            WriteError("Sub DrawTurbidity", ex)
        End Try
    End Sub

    'Alpha-Säurefactor
    Private Sub DrawAlpha()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' This is the layout shared by the one-term formulas: a font10 run ending in Estr, a
            ' font8 subscript, then the factor.
            s = "c [mg/l] = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            ' Subtracting 3 pulls the subscript back toward the measured text; if the first run
            ' measures 80 pixels, the subscript starts at 10 + 80 - 3 = 87.
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "360"
            ' The subscript uses the smaller font8 and drops five pixels below the main text.
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            ' The 5 pixel overlap offsets the padding that MeasureString includes around measured
            ' text, so the factor sits close to the subscript.
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 80"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawAlpha", ex)
        End Try
    End Sub

    'Anthocyanogene in Rotbieren
    Private Sub DrawAnthocyanogene()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' This is a cubic in the same Estr quantity: three terms, where the second and third
            ' carry a superscript power after their subscript.
            s = "c [mg/l] = 0.287 + " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            ' Here 5 is subtracted after each main run and nothing after subscripts, unlike the 3
            ' and 5 used by the one-term formulas.
            mx = mx + btgr.MeasureString(s, font10).Width - 5
            s = "550"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " x 161.7 + " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 5
            s = "550"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' The superscript is drawn at my - 5, ten pixels above the subscript row, right after
            ' the subscript so that both follow the same Estr.
            btgr.DrawString("2", font8, Brushes.Blue, mx, my - 5)
            mx = mx + btgr.MeasureString("2", font8).Width
            s = " x 183.5 - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 5
            s = "550"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' The cubed term uses the same placement as the squared one.
            btgr.DrawString("3", font8, Brushes.Blue, mx, my - 5)
            mx = mx + btgr.MeasureString("3", font8).Width
            s = " x 92.043"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawAnthocyanogene", ex)
        End Try
    End Sub

    'Farbe
    Private Sub DrawFarbe()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' F is drawn as a literal letter; no value is put into the picture.
            s = "EBC = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "430"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 25 x F"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawFarbe", ex)
        End Try
    End Sub


    'Bittereinheiten
    Private Sub DrawBitter()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            s = "BU = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "275"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            ' The multiplier follows rbtBier: 50 when it is checked and 100 otherwise. The choice
            ' is read at drawing time, so the picture shows the radio button state at the moment
            ' this method runs.
            If rbtBier.Checked Then
                s = " x 50"
            Else
                s = " x 100"
            End If
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawBitter", ex)
        End Try
    End Sub

    'Karotine
    Private Sub DrawKarotine()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' The layout matches DrawAlpha; only the subscript text and the trailing factor
            ' differ.
            s = "c [mg/l] = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "450"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 4 x F"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawKarotine", ex)
        End Try
    End Sub

    'Polyphenole
    Private Sub DrawPolyphenole()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' The same one-term layout is used, with its own subscript and factor.
            s = "c [mg/l] = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "600"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 820"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawPolyphenole", ex)
        End Try
    End Sub

    'Kupfer
    Private Sub DrawKupfer()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' The same one-term layout is used: -3 after the main run and -5 after the subscript.
            s = "c [mg/l] = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "445"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 8.8"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawKupfer", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is a one-term formula with the same offsets as DrawKupfer, ending in the factor 3.
    ''' </summary>
    Private Sub DrawNickel()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            s = "c [mg/l] = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "530"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 3"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawNickel", ex)
        End Try
    End Sub

    'Thio-Harnstoff
    Private Sub DrawThio()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' This is a bracketed difference of two Estr terms, each with a two-part subscript,
            ' followed by the factors.
            s = "TBZ = (" & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 448"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            ' The second term repeats the -3 then -5 spacing, so both subscripts sit equally close
            ' to their Estr.
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Bla., 448"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " ) x 10 x F"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawThio", ex)
        End Try
    End Sub

    'Diketone (Diacetyl)
    Private Sub DrawDiketone()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' This is a one-term layout with the usual -3 and -5 overlaps.
            s = "c [mg/l] = " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "335"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 1.2"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawDiketone", ex)
        End Try
    End Sub

    'Zyklamat
    Private Sub DrawCyclamat()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' The leading factor 1.123 is part of the first run, so the whole run is measured as
            ' one piece before the subscript.
            s = "c [mg/l] = 1.123 x " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 314"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            ' No overlap is taken off after this subscript, which leaves room before the
            ' multiplication sign.
            mx = mx + btgr.MeasureString(s, font8).Width
            s = "  x "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width
            s = "D"
            ' The fontgreek glyph is drawn three pixels higher than the main text, and the
            ' following run overlaps it by 2 pixels.
            btgr.DrawString(s, fontgreek, Brushes.Blue, mx, my - 3)
            mx = mx + btgr.MeasureString(s, fontgreek).Width - 2
            ' Estr follows the glyph directly, and its subscript is placed with no overlap.
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width
            s = "Std. Cycl., 314"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
        Catch ex As Exception
            WriteError("Sub DrawCyclamat", ex)
        End Try
    End Sub

    'Eisen Dithizon
    Private Sub DrawEisen()
        Dim s As String
        Dim mx, my, mx1 As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            ' mx1 is the left edge shared by the numerator, the fraction bar and the denominator.
            mx = 10 : mx1 = 0 : my = 30
            s = "c [mg/ml] = "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            ' A 10 pixel gap separates the label from the fraction.
            mx = mx + btgr.MeasureString(s, font10).Width + 10
            mx1 = mx
            ' The numerator is raised to y 15, while the label stays at y 30.
            my = my - 15
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 560"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' The bar sits at y 39, between the numerator at 15 and the denominator at 45. It runs
            ' 90 pixels past the numerator's end instead of being measured against the
            ' denominator.
            btgr.DrawLine(Pens.Black, mx1, my + 24, mx + 90, my + 24)
            ' Resetting mx to mx1 left-aligns the denominator with the numerator.
            mx = mx1
            ' The denominator drops to y 45, 30 below the numerator.
            my = my + 30
            s = "V"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp."
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " x "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            ' The extra 5 pixels widen the gap before the fontgreek glyph in the denominator.
            mx = mx + btgr.MeasureString(s, font10).Width + 5
            s = "D"
            btgr.DrawString(s, fontgreek, Brushes.Blue, mx, my - 3)
            mx = mx + btgr.MeasureString(s, fontgreek).Width - 2
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Std. Fe, 560"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
        Catch ex As Exception
            WriteError("Sub DrawEisen", ex)
        End Try
    End Sub

    'Anionaktive Detergentien
    Private Sub DrawFAN()
        Dim s As String
        Dim mx, my, mx1 As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : mx1 = 0 : my = 30
            s = "c [mg/l] = "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width
            ' The numerator is lifted to y 15 and shifted 5 pixels right, and mx1 records that
            ' left edge.
            my = my - 15
            mx = mx + 5
            mx1 = mx
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 570"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Bla., 570"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Cor., 570"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' my returns to 30, so the bar lands at y 35, closer to the numerator than DrawEisen's
            ' bar at y 39.
            my = my + 15
            ' The bar runs from mx1 to 10 pixels past the end of the three-term numerator.
            btgr.DrawLine(Pens.Black, mx1, my + 5, mx + 10, my + 5)
            s = " x 2 x F"
            ' The trailing factor is placed 20 pixels after the numerator's end on the label row,
            ' so it lies right of the bar, which ends at mx + 10.
            btgr.DrawString(s, font10, Brushes.Blue, mx + 20, my)
            ' The denominator starts at a fixed 55 pixel indent from mx1 rather than a measured
            ' position.
            mx = mx1 + 55
            ' The denominator's text origin is y 41, that is 30 + 11.
            my = my + 11
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Std., 570"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Bla., 570"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
        Catch ex As Exception
            WriteError("Sub DrawFAN", ex)
        End Try
    End Sub

    Private Sub DrawWeser()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' This is a bracketed difference of two subscripted Estr terms times the factors.
            s = "c [mg/l] = (" & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "450"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            ' Two spaces before the minus widen the gap after the first subscript.
            s = "  - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "550"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = ") x 40 x F"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawWeser", ex)
        End Try
    End Sub

    'Iso-Alpha-Säurefactor
    Private Sub DrawIsoAlpha()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            s = "c [mg/l] = (" & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "255"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            ' The closing bracket, the factor and the opening of the second term form one run, so
            ' the second Estr is measured together with them.
            s = " x 48.5) - (" & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "360"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width - 5
            s = " x 26.5)"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawIsoAlpha", ex)
        End Try
    End Sub

    'Kupfer / Cuproine
    Private Sub DrawKupfer2()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' Three subscripted terms are subtracted inside brackets; here subscripts get no
            ' trailing overlap, unlike the one-term formulas.
            s = "c [mg/l] = (" & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 435"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Bla., 435"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Cor., 435"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = ") x "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width
            ' The fontgreek glyph sits at my - 3, as in DrawCyclamat, followed by Estr and its
            ' subscript.
            s = "D"
            btgr.DrawString(s, fontgreek, Brushes.Blue, mx, my - 3)
            mx = mx + btgr.MeasureString(s, fontgreek).Width - 2
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width
            s = "Std. Cu, 435"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
        Catch ex As Exception
            WriteError("Sub DrawKupfer2", ex)
        End Try
    End Sub

    'Iodprobe
    Private Sub DrawIodprobe()
        Dim s As String
        Dim mx, my As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : my = 30
            ' The formula opens with a fontgreek glyph at x 10, drawn three pixels above the main
            ' text.
            s = "D"
            btgr.DrawString(s, fontgreek, Brushes.Blue, mx, my - 3)
            mx = mx + btgr.MeasureString(s, fontgreek).Width - 2
            ' Estr appears twice in this run, once right after the glyph and once after the
            ' opening bracket.
            s = Estr & " = (" & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 578"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " - " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "I2, 578"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' The coefficient 0.952 shares the run with the third Estr, whose subscript follows.
            s = " - 0.952 x " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Sup., 578"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = ") x 5"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
        Catch ex As Exception
            WriteError("Sub DrawIodprobe", ex)
        End Try
    End Sub

    'Kohlenhydrate (mg/100ml)
    Private Sub DrawKohlenhydrate()
        Dim s As String
        Dim mx, my, mx1 As Single
        Try
            btgr.Clear(System.Windows.Forms.Control.DefaultBackColor)
            DrawFrame()
            mx = 10 : mx1 = 0 : my = 30
            ' The first factor is a text c with a font8 subscript, followed by F with its own
            ' subscript, before the chain of three fractions.
            s = "c [mg/100ml] = c"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Std."
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " x F"
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Dil."
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            s = " x "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width + 5
            ' mx1 marks the left edge of the first fraction; it is taken after the 5 pixel gap
            ' that follows " x ".
            mx1 = mx
            ' The first numerator sits at y 15; its bar lands at y 39 and its denominator at y 45.
            my = my - 15
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 625"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' This bar spans only the numerator's width, from mx1 to the current mx.
            btgr.DrawLine(Pens.Black, mx1, my + 24, mx, my + 24)
            mx = mx1
            my = my + 30
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Std., 625"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            ' The 10 pixel gap is counted from the end of the denominator row, so the equals sign
            ' follows the bottom row's width.
            mx = mx + btgr.MeasureString(s, font8).Width + 10
            ' This returns to y 30 so the equals sign lines up with the label.
            my = my - 15
            s = " = "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width + 5
            ' mx1 moves to the second fraction's left edge, after the equals sign and a 5 pixel
            ' gap.
            mx1 = mx
            ' The second numerator is raised to y 15, as in the first fraction.
            my = my - 15
            s = "4 x 500 x " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 625"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' This bar again spans only the numerator's width, from mx1 to the current mx.
            btgr.DrawLine(Pens.Black, mx1, my + 24, mx, my + 24)
            mx = mx1
            ' The second denominator sits at y 45, left-aligned with its numerator.
            my = my + 30
            s = "2 x 1000 x " & Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Std., 625"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            ' The same 10 pixel gap after the denominator comes before the second equals sign.
            mx = mx + btgr.MeasureString(s, font8).Width + 10
            ' my returns to 30 once more for the equals sign.
            my = my - 15
            s = " = "
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width + 5
            ' mx1 moves to the start of the third fraction, so that fraction's bar and denominator
            ' align with its own numerator.
            mx1 = mx
            ' The third numerator is lifted to y 15, so all three fractions share the same rows.
            my = my - 15
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Smp., 625"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
            ' The third bar, like the others, stops at the end of its numerator.
            btgr.DrawLine(Pens.Black, mx1, my + 24, mx, my + 24)
            mx = mx1
            my = my + 30
            s = Estr
            btgr.DrawString(s, font10, Brushes.Blue, mx, my)
            mx = mx + btgr.MeasureString(s, font10).Width - 3
            s = "Std., 625"
            btgr.DrawString(s, font8, Brushes.Blue, mx, my + 5)
            mx = mx + btgr.MeasureString(s, font8).Width
        Catch ex As Exception
            WriteError("Sub DrawKohlenhydrate", ex)
        End Try
    End Sub

End Class
