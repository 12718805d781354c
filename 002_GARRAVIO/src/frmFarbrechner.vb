' A colour calculator window that shows one colour at once in six systems: XYZ tristimulus values,
' xyz chromaticity, L*a*b*, L*u*v*, RGB and CMYK. Each system has its own scrollbars and text
' boxes. Moving a scrollbar or typing a value turns that system back into XYZ and rebuilds every
' other system from it through Set_Value, with the conversions done by the clsColor instance
' Rechner. All the handlers share the colour arrays and two flags. IsActivated keeps them idle
' until the form is first shown, and IsSystem stops the scrollbar and text updates made during a
' recalculation from starting another one. SetMyParent and CIE_XYZ must both be set before the
' form is shown.
#Region "Namensraum"
#End Region
Friend Class frmFarbrechner
    ''' <summary>
    ''' Owner window, used for error output and for the Vista check in Load; Load and WriteError
    ''' both reach through it, so it has to be set before the form is shown.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Only created by the SetMyParent setter; every conversion in the Farbeinstellung region calls
    ''' it, so no slider may fire before that setter has run.
    ''' </summary>
    Private Rechner As clsColor = Nothing 'Klasse für Farbberechnungen

    ''' <summary>
    ''' Assigning a parent also creates a fresh clsColor and hands it the same parent, so assigning
    ''' again replaces the calculator without disposing the old one.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Set(ByVal value As frmUVIS)
            MyParent = value
            Rechner = New clsColor()
            Rechner.SetMyParent = MyParent 'elterliches Objekt aktivieren
        End Set
        Get
            Return MyParent
        End Get
    End Property
    ''' <summary>
    ''' Expects six values: the sample X, Y, Z in elements 0 to 2 and the reference white X, Y, Z in
    ''' elements 3 to 5. Fewer than six elements ends in the catch after the earlier slots have
    ''' already been written.
    ''' </summary>
    Friend WriteOnly Property CIE_XYZ() As Double()
        Set(ByVal value As Double())
            Try
                XYZ(0) = value(0)
                XYZ(1) = value(1)
                XYZ(2) = value(2)
                XYZn(0) = value(3)
                XYZn(1) = value(4)
                XYZn(2) = value(5)
                ' GSumme first holds the white's sum so that kxyzn becomes the white's
                ' chromaticity; e.g. white (95, 100, 105) sums to 300, giving kxyzn = (0.3167,
                ' 0.3333, 0.35).
                GSumme = value(3) + value(4) + value(5)
                kxyzn(0) = XYZn(0) / GSumme
                kxyzn(1) = XYZn(1) / GSumme
                kxyzn(2) = XYZn(2) / GSumme
                ' GSumme is then overwritten with the sample's X+Y+Z, e.g. 20+30+50 = 100; the xyz
                ' sliders scale chromaticity by this total, so those edits keep X+Y+Z fixed at the
                ' value given here.
                GSumme = value(0) + value(1) + value(2)
            Catch ex As Exception
                WriteError("Property CIE_XYZ, value = " & value.ToString(), ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Numbers are written with the invariant culture so the decimal point is always '.', which
    ''' matches Val, which reads only '.' as the decimal separator when text is parsed back.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Private XYZ() As Double = New Double(2) {} 'Referenz tristimulus Werte
    ''' <summary>
    ''' Chromaticity of the current colour, each component X, Y or Z divided by X+Y+Z, so the three
    ''' normally sum to 1.
    ''' </summary>
    Private kxyz() As Double = New Double(2) {}
    Private XYZn() As Double = New Double(2) {} 'normierter Referenz tristimulus Werte
    ''' <summary>
    ''' Chromaticity of the reference white, fixed by CIE_XYZ and passed with kxyz to Get_uv_Stern
    ''' for u* and v*.
    ''' </summary>
    Private kxyzn() As Double = New Double(2) {}
    Private Lab() As Double = New Double(2) {}
    Private Luv() As Double = New Double(2) {}
    ''' <summary>
    ''' RGB holds integers 0 to 255; every other system is kept as Double.
    ''' </summary>
    Private RGB() As Integer = New Integer(2) {}
    Private CMYK() As Double = New Double(3) {}
    ''' <summary>
    ''' Sum X+Y+Z taken from CIE_XYZ; the xyz handlers and Set_Value(3) multiply chromaticities by
    ''' it to get XYZ back.
    ''' </summary>
    Private GSumme As Double = 0
    ''' <summary>
    ''' True while values are being pushed into the controls; handlers seeing it only copy the
    ''' scrollbar value into their text box and TextValueChanged returns at once, so one user change
    ''' causes one recalculation.
    ''' </summary>
    Private IsSystem As Boolean = False
    ''' <summary>
    ''' False until the first Shown event; until then every scrollbar and text handler returns
    ''' without doing anything.
    ''' </summary>
    Private IsActivated As Boolean = False

    ''' <summary>
    ''' Releases the calculator and drops every colour array, the culture and the parent; any
    ''' conversion or handler running afterwards ends in the catch.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If Not Rechner Is Nothing Then
                Rechner.Dispose()
                Rechner = Nothing
            End If
            XYZ = Nothing
            kxyz = Nothing
            XYZn = Nothing
            kxyzn = Nothing
            Lab = Nothing
            Luv = Nothing
            RGB = Nothing
            CMYK = Nothing
            XYZ = Nothing
            kxyz = Nothing
            XYZn = Nothing
            kxyzn = Nothing
            Lab = Nothing
            Luv = Nothing
            RGB = Nothing
            CMYK = Nothing
            GSumme = 0
            IsSystem = False
            IsActivated = False
            CI = Nothing
            MyParent = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions raised while disposing are swallowed here.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            System.GC.SuppressFinalize(Me)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the form name and the calling method to the exception text and passes it to the
    ''' parent's error output; if that fails, for instance without a parent, the error is dropped.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim n As String = "Form " & Name & ", " & Caller & vbNewLine & e.ToString()
            MyParent.WriteErrorM(n, e) 'Fehlerausgabe
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The colour arrays already start at zero from their declarations; the real sample and white
    ''' values arrive later through CIE_XYZ.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        Try
            ' Dieser Aufruf ist für den Designer erforderlich
            InitializeComponent()
            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
            XYZ.Initialize()
            kxyz.Initialize()
            XYZn.Initialize()
            kxyzn.Initialize()
            Lab.Initialize()
            Luv.Initialize()
            RGB.Initialize()
            CMYK.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    Private Sub frmFarbrechner_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'Wertausgabe nur einmal beim Start durchführen
        Try
            ' Runs once: IsActivated is set before the XYZ scrollbars are assigned so that their
            ' ValueChanged handlers are live and recalculate; e.g. X = 20 sets sbGX to 2000. The
            ' final Set_Value(0) then fills every system from the full XYZ even if a scrollbar
            ' value did not change and raised no event.
            If Not IsActivated Then
                IsActivated = True
                sbGX.Value = CInt(100 * XYZ(0)) 'Events auslösen
                sbGY.Value = CInt(100 * XYZ(1))
                sbGZ.Value = CInt(100 * XYZ(2))
                Set_Value(0)
            End If
        Catch ex As Exception
            WriteError("Sub frmFarbrechner_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs MyParent already set, both for the Vista check and for error reporting.
    ''' </summary>
    Private Sub frmFarbrechner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The window has a fixed size in pixels, with 12 pixels added in height when the
            ' parent reports not running on Vista.
            Width = 925 'Controls bei 96 dpi und Theme XP-Style
            Height = 595
            If Not MyParent.Runs_On_Vista Then Height += 12 'Vista
            Text = "QUARIRIA® UVVIS Color Calculator © M. Mustermann"
            setMin()
            SetMax() 'Scrollbar-Wertebereich setzen
            ' Equal minimum and maximum sizes stop the user resizing the window.
            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmFarbrechner_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Scrollbars hold integers, so each system uses a fixed scale: RGB in units (0 to 255), L*, C,
    ''' M, Y and K in tenths (0 to 100.0), chromaticity in thousandths (0 to 1.000), XYZ in
    ''' hundredths (up to 130.00), and a*, b*, u*, v* in tenths (±130.0).
    ''' </summary>
    Private Sub SetMax() 'Max
        sbR.Maximum = 255
        sbG.Maximum = 255
        sbB.Maximum = 255
        sbL1.Maximum = 1000
        sbL2.Maximum = 1000
        sbC.Maximum = 1000
        sbM.Maximum = 1000
        sbY.Maximum = 1000
        sbK.Maximum = 1000
        sbkx.Maximum = 1000
        sbky.Maximum = 1000
        sbkz.Maximum = 1000
        sbGX.Maximum = 13000
        sbGY.Maximum = 13000
        sbGZ.Maximum = 13000
        sbas.Maximum = 1300
        sbbs.Maximum = 1300
        sbus.Maximum = 1300
        sbvs.Maximum = 1300
    End Sub

    Private Sub setMin()
        sbR.Minimum = 0
        sbG.Minimum = 0
        sbB.Minimum = 0
        sbL1.Minimum = 0
        sbL2.Minimum = 0
        sbC.Minimum = 0
        sbM.Minimum = 0
        sbY.Minimum = 0
        sbK.Minimum = 0
        sbkx.Minimum = 0
        sbky.Minimum = 0
        sbkz.Minimum = 0
        ' A minimum of 1 hundredth keeps each tristimulus value at least 0.01, so X+Y+Z never
        ' reaches zero through the sliders and the chromaticity division in xyz_From_XYZ always
        ' has a positive divisor.
        sbGX.Minimum = 1 'XYZ(x) > 0
        sbGY.Minimum = 1 'XYZ(y) > 0
        sbGZ.Minimum = 1 'XYZ(z) > 0
        sbas.Minimum = -1300
        sbbs.Minimum = -1300
        sbus.Minimum = -1300
        sbvs.Minimum = -1300
    End Sub

    ''' <summary>
    ''' Handles typed input for every text box. It clamps the value to min..max, stores it in the
    ''' array slot belonging to the box o, and recalculates with v as the Set_Value system code (0
    ''' XYZ, 1 L*a*b*, 2 L*u*v*, 3 xyz, 4 RGB, 5 CMYK).
    ''' </summary>
    Private Sub TextValueChanged(ByVal o As TextBox, ByVal min As Double, ByVal max As Double, ByVal v As Integer)
        Try
            If IsSystem Then Exit Sub
            Dim wert As Double = Val(o.Text)
            ' Rewriting an out-of-range text raises TextChanged again, so a nested call stores the
            ' clamped value and recalculates before this call carries on; e.g. typing 300 in txtR
            ' gives "255", RGB(0) = 255 and Set_Value(4), and then this call stores 255 again.
            If wert < min Then o.Text = min.ToString(CI)
            If wert > max Then o.Text = max.ToString(CI)
            If o.Equals(txtR) = True Then RGB(0) = CInt(Val(o.Text))
            If o.Equals(txtG) = True Then RGB(1) = CInt(Val(o.Text))
            If o.Equals(txtB) = True Then RGB(2) = CInt(Val(o.Text))
            If o.Equals(txtC) = True Then CMYK(0) = Val(o.Text)
            If o.Equals(txtM) = True Then CMYK(1) = Val(o.Text)
            If o.Equals(txtY) = True Then CMYK(2) = Val(o.Text)
            If o.Equals(txtK) = True Then CMYK(3) = Val(o.Text)
            If o.Equals(txtL1) = True Then Lab(0) = Val(o.Text)
            If o.Equals(txtas) = True Then Lab(1) = Val(o.Text)
            If o.Equals(txtbs) = True Then Lab(2) = Val(o.Text)
            If o.Equals(txtL2) = True Then Luv(0) = Val(o.Text)
            If o.Equals(txtus) = True Then Luv(1) = Val(o.Text)
            If o.Equals(txtvs) = True Then Luv(2) = Val(o.Text)
            If o.Equals(txtkx) = True Then kxyz(0) = Val(o.Text)
            If o.Equals(txtky) = True Then kxyz(1) = Val(o.Text)
            If o.Equals(txtkz) = True Then kxyz(2) = Val(o.Text)
            If o.Equals(txtGX) = True Then XYZ(0) = Val(o.Text)
            If o.Equals(txtGY) = True Then XYZ(1) = Val(o.Text)
            If o.Equals(txtGZ) = True Then XYZ(2) = Val(o.Text)
            ' Val yields 0 for text that is not a number, so an empty or non-numeric box counts as
            ' 0 and is clamped up to min if 0 lies below it.
            Set_Value(v)
        Catch ex As Exception
            WriteError("Sub TextValueChanged", ex)
        End Try
    End Sub

    'Eigabe der UVVIS-Werte im XYZ-Farbsystem
    Private Sub sbGX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbGX.ValueChanged
        Try
            ' The same pattern holds for every scrollbar handler: do nothing before Shown,
            ' recalculate only when the user moved the bar, and always copy the bar's value into
            ' its text box so that SetColor and the user see the new number.
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' Scrollbar in hundredths: value 2000 gives X = 20.
                XYZ(0) = sbGX.Value / 100D
                If XYZ(0) = 0 And XYZ(1) = 0 And XYZ(2) = 0 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    CMYK(0) = 100
                    CMYK(1) = 100
                    CMYK(2) = 100
                    CMYK(3) = 100
                End If
                Set_Value(0)
            End If
            txtGX.Text = XYZ(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbGX_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbGY_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbGY.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' Only Y changes; X and Z keep their values and the other systems are rebuilt from
                ' XYZ through Set_Value(0).
                XYZ(1) = sbGY.Value / 100D
                Set_Value(0)
            End If
            txtGY.Text = XYZ(1).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbGY_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbGZ_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbGZ.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                XYZ(2) = sbGZ.Value / 100D
                Set_Value(0)
            End If
            txtGZ.Text = XYZ(2).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbGZ_ValueChanged", ex)
        End Try
    End Sub

    'Eingabe der UVVIS-Werte im RGB-Farbsystem
    Private Sub sbR_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbR.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' One channel changes and the full triple, with the other two channels unchanged,
                ' is converted to XYZ.
                RGB(0) = sbR.Value
                XYZ_From_RGB(RGB)
                If RGB(0) = 255 And RGB(1) = 255 And RGB(2) = 255 Then
                    CMYK(0) = 0
                    CMYK(1) = 0
                    CMYK(2) = 0
                    CMYK(3) = 0
                End If
                If RGB(0) = 0 And RGB(1) = 0 And RGB(2) = 0 Then
                    CMYK(0) = 100
                    CMYK(1) = 100
                    CMYK(2) = 0
                    CMYK(3) = 100
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                ' Code 4 rebuilds XYZ from RGB and then refreshes XYZ, xyz, L*a*b*, L*u*v* and
                ' CMYK, so the CMYK, L* and L*u*v* values set just above are recomputed there.
                Set_Value(4)
            End If
            txtR.Text = RGB(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbR_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbG_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbG.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                RGB(1) = sbG.Value
                XYZ_From_RGB(RGB)
                If RGB(0) = 255 And RGB(1) = 255 And RGB(2) = 255 Then
                    CMYK(0) = 0
                    CMYK(1) = 0
                    CMYK(2) = 0
                    CMYK(3) = 0
                End If
                If RGB(0) = 0 And RGB(1) = 0 And RGB(2) = 0 Then
                    CMYK(0) = 100
                    CMYK(1) = 100
                    CMYK(2) = 0
                    CMYK(3) = 100
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                Set_Value(4)
            End If
            txtG.Text = RGB(1).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbG_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbB_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbB.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                RGB(2) = sbB.Value
                XYZ_From_RGB(RGB)
                If RGB(0) = 255 And RGB(1) = 255 And RGB(2) = 255 Then
                    CMYK(0) = 0
                    CMYK(1) = 0
                    CMYK(2) = 0
                    CMYK(3) = 0
                End If
                If RGB(0) = 0 And RGB(1) = 0 And RGB(2) = 0 Then
                    CMYK(0) = 100
                    CMYK(1) = 100
                    CMYK(2) = 0
                    CMYK(3) = 100
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                Set_Value(4)
            End If
            txtB.Text = RGB(2).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbB_ValueChanged", ex)
        End Try
    End Sub

    'Eingabe der UVIS-Werte im L*u*v*-Farbsystem
    Private Sub sbvs_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbvs.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' Tenths of a unit: value -255 gives v* = -25.5.
                Luv(2) = sbvs.Value / 10D
                Set_Value(2)
            End If
            txtvs.Text = Luv(2).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbvs_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbus_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbus.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                Luv(1) = sbus.Value / 10D
                Set_Value(2)
            End If
            txtus.Text = Luv(1).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbus_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbL2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbL2.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' Code 2 converts the whole L*u*v* triple back to XYZ with Luv_To_XYZ and rebuilds
                ' the rest, leaving the L*u*v* bars as the user set them.
                Luv(0) = sbL2.Value / 10D
                If Lab(0) = 0 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    CMYK(0) = 100
                    CMYK(1) = 100
                    CMYK(2) = 100
                    CMYK(3) = 100
                End If
                Set_Value(2)
            End If
            txtL2.Text = Luv(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbL2_ValueChanged", ex)
        End Try
    End Sub

    'Eingabe der UVIS-Werte im L*a*b*-Farbsystem
    Private Sub sbbs_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbbs.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                Lab(2) = sbbs.Value / 10D
                ' The new b* is combined with the current L* and a*; Lab_To_XYZ receives only the
                ' white's X and Z.
                XYZ = Rechner.Lab_To_XYZ(Lab(0), Lab(1), Lab(2), XYZn(0), XYZn(2))
                Set_Value(1)
            End If
            txtbs.Text = Lab(2).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbbs_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbas_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbas.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                Lab(1) = sbas.Value / 10D
                XYZ = Rechner.Lab_To_XYZ(Lab(0), Lab(1), Lab(2), XYZn(0), XYZn(2))
                Set_Value(1)
            End If
            txtas.Text = Lab(1).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbas_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbL1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbL1.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' L* in tenths: value 500 gives L* = 50.
                Lab(0) = sbL1.Value / 10D
                XYZ = Rechner.Lab_To_XYZ(Lab(0), Lab(1), Lab(2), XYZn(0), XYZn(2))
                If Lab(0) = 0 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    CMYK(0) = 100
                    CMYK(1) = 100
                    CMYK(2) = 100
                    CMYK(3) = 100
                End If
                Set_Value(1)
            End If
            txtL1.Text = Lab(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbL1_ValueChanged", ex)
        End Try
    End Sub

    'Eingabe der UVVIS-Werte im xyz-Farbsystem
    Private Sub sbkz_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbkz.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' The guard is raised before the other two chromaticity bars are moved, so their
                ' handlers do not run this redistribution again and only refresh their text boxes.
                IsSystem = True
                ' xx is the change in z; half of it is taken from x and half from y so the three
                ' still sum to 1. E.g. (0.3, 0.3, 0.4) with z moved to 0.6 gives xx = 0.2 and
                ' (0.2, 0.2, 0.6).
                Dim xx As Double = sbkz.Value / 1000 - kxyz(2)
                kxyz(2) = sbkz.Value / 1000

                'Gainsvorgabe für zwei Reglerstellung
                kxyz(0) -= xx / 2
                kxyz(1) -= xx / 2

                'Correction if kx > 1
                If kxyz(1) > 1 Then
                    ' When a share goes above 1, the excess is moved to the other share so the sum
                    ' stays unchanged.
                    kxyz(0) -= kxyz(1) - 1
                    kxyz(1) = 1
                End If
                If kxyz(0) > 1 Then
                    kxyz(1) -= kxyz(0) - 1
                    kxyz(0) = 1
                End If

                'Correction if kx < 0
                If kxyz(1) < 0 Then
                    ' A negative share is pushed onto the other one; e.g. (0.05, 0.5, 0.45) with z
                    ' moved to 0.65 gives x = -0.05 and y = 0.4, then y = 0.35 and x = 0, still
                    ' summing to 1.
                    kxyz(0) += kxyz(1)
                    kxyz(1) = 0
                End If
                If kxyz(0) < 0 Then
                    kxyz(1) += kxyz(0)
                    kxyz(0) = 0
                End If

                ' Writing the recalculated shares back to their bars happens while IsSystem is
                ' still True, so the sbkx and sbky handlers only refresh their text boxes.
                sbkx.Value = CInt(1000 * kxyz(0))
                sbky.Value = CInt(1000 * kxyz(1))
                IsSystem = False

                ' Code 3 rebuilds all of XYZ as kxyz times GSumme and refreshes the remaining
                ' systems, leaving the chromaticity bars unchanged.
                XYZ(2) = sbkz.Value / 1000 * GSumme
                Set_Value(3)
            End If
            txtkz.Text = kxyz(2).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbkz_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbky_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbky.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                IsSystem = True
                ' Same redistribution as for z: half of the change in y is taken from x and half
                ' from z, and the excess or deficit is then moved between x and z.
                Dim xx As Double = sbky.Value / 1000 - kxyz(1)
                kxyz(1) = sbky.Value / 1000

                'Gainsvorgabe für zwei Reglerstellung
                kxyz(0) -= xx / 2
                kxyz(2) -= xx / 2

                'Correction if kx > 1
                If kxyz(0) > 1 Then
                    kxyz(2) -= kxyz(0) - 1
                    kxyz(0) = 1
                End If
                If kxyz(2) > 1 Then
                    kxyz(0) -= kxyz(2) - 1
                    kxyz(2) = 1
                End If

                'Correction if kx < 0
                If kxyz(0) < 0 Then
                    kxyz(2) += kxyz(0)
                    kxyz(0) = 0
                End If
                If kxyz(2) < 0 Then
                    kxyz(0) += kxyz(2)
                    kxyz(2) = 0
                End If

                sbkx.Value = CInt(1000 * kxyz(0))
                sbkz.Value = CInt(1000 * kxyz(2))
                IsSystem = False

                XYZ(1) = sbky.Value / 1000 * GSumme
                Set_Value(3)
            End If
            txtky.Text = kxyz(1).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbky_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbkx_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbkx.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                IsSystem = True
                ' Same redistribution: half of the change in x is taken from y and half from z,
                ' keeping the sum at 1.
                Dim xx As Double = sbkx.Value / 1000 - kxyz(0)
                kxyz(0) = sbkx.Value / 1000

                'Gainsvorgabe für zwei Reglerstellung
                kxyz(1) -= xx / 2
                kxyz(2) -= xx / 2

                'Correction if kx > 1
                If kxyz(1) > 1 Then
                    kxyz(2) -= kxyz(1) - 1
                    kxyz(1) = 1
                End If
                If kxyz(2) > 1 Then
                    kxyz(1) -= kxyz(2) - 1
                    kxyz(2) = 1
                End If

                'Correction if kx < 0
                If kxyz(1) < 0 Then
                    kxyz(2) += kxyz(1)
                    kxyz(1) = 0
                End If
                If kxyz(2) < 0 Then
                    kxyz(1) += kxyz(2)
                    kxyz(2) = 0
                End If

                sbky.Value = CInt(1000 * kxyz(1))
                sbkz.Value = CInt(1000 * kxyz(2))
                IsSystem = False

                XYZ(0) = sbkx.Value / 1000 * GSumme
                Set_Value(3)
            End If
            txtkx.Text = kxyz(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbkx_ValueChanged", ex)
        End Try
    End Sub

    'Eingabe der UVIS-Werte im CMYK-Farbsystem
    Private Sub sbK_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbK.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                ' CMYK percentages in tenths: value 455 gives K = 45.5 %.
                CMYK(3) = sbK.Value / 10D
                ' CMYK goes through RGB to reach XYZ. The converted RGB is passed on directly,
                ' and the RGB field is refilled later by SetRGB inside Set_Value(5).
                XYZ_From_RGB(RGB_From_CMYK())
                ' Presets for pure black and for zero C, M, Y; Set_Value(5) then recomputes RGB
                ' and L*, L*u*v* from XYZ.
                If CMYK(0) = 100 And CMYK(1) = 100 And CMYK(2) = 100 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                If CMYK(0) = 0 And CMYK(1) = 0 And CMYK(2) = 0 Then
                    RGB(0) = 255
                    RGB(1) = 255
                    RGB(2) = 255
                End If
                Set_Value(5)
            End If
            txtK.Text = CMYK(3).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbK_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbY_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbY.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                CMYK(2) = sbY.Value / 10D
                XYZ_From_RGB(RGB_From_CMYK())
                If CMYK(0) = 100 And CMYK(1) = 100 And CMYK(2) = 100 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                If CMYK(0) = 0 And CMYK(1) = 0 And CMYK(2) = 0 Then
                    RGB(0) = 255
                    RGB(1) = 255
                    RGB(2) = 255
                End If
                Set_Value(5)
            End If
            txtY.Text = CMYK(2).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbY_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbM_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbM.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                CMYK(1) = sbM.Value / 10D
                XYZ_From_RGB(RGB_From_CMYK())
                If CMYK(0) = 100 And CMYK(1) = 100 And CMYK(2) = 100 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                If CMYK(0) = 0 And CMYK(1) = 0 And CMYK(2) = 0 Then
                    RGB(0) = 255
                    RGB(1) = 255
                    RGB(2) = 255
                End If
                Set_Value(5)
            End If
            txtM.Text = CMYK(1).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbM_ValueChanged", ex)
        End Try
    End Sub
    Private Sub sbC_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbC.ValueChanged
        Try
            If Not IsActivated Then Exit Sub
            If Not IsSystem Then
                CMYK(0) = sbC.Value / 10D
                XYZ_From_RGB(RGB_From_CMYK())
                If CMYK(0) = 100 And CMYK(1) = 100 And CMYK(2) = 100 Then
                    RGB(0) = 0
                    RGB(1) = 0
                    RGB(2) = 0
                    Lab(0) = 0
                    Luv(0) = 0
                End If
                If CMYK(0) = 0 And CMYK(1) = 0 And CMYK(2) = 0 Then
                    RGB(0) = 255
                    RGB(1) = 255
                    RGB(2) = 255
                End If
                Set_Value(5)
            End If
            txtC.Text = CMYK(0).ToString(CI)
        Catch ex As Exception
            WriteError("Sub sbC_ValueChanged", ex)
        End Try
    End Sub

    'liest aus den Editfeldern die RGB Werte aus und setzt Farbe der Box
    Private Sub SetColor()
        ' Reads the RGB text boxes rather than the RGB array; they hold the current values because
        ' the RGB scrollbar handlers copy each new bar value into its box, even during a
        ' recalculation.
        Dim rc As Integer = 0
        Dim gc As Integer = 0
        Dim bc As Integer = 0
        Dim mycolor As Color = Nothing
        Try
            rc = CInt(Val(Me.txtR.Text.Trim))
            gc = CInt(Val(Me.txtG.Text.Trim))
            bc = CInt(Val(Me.txtB.Text.Trim))
            mycolor = Color.FromArgb(rc, gc, bc)
            Me.PictureBox1.BackColor = mycolor
        Catch ex As Exception
            ' Any failure, such as a value outside 0 to 255 for Color.FromArgb, shows pure red as
            ' a visible sign of an error.
            WriteError("Sub SetColor", ex)
            rc = 255
            gc = 0
            bc = 0
            mycolor = Color.FromArgb(rc, gc, bc)
            Me.PictureBox1.BackColor = mycolor
        End Try
    End Sub

    ''' <summary>
    ''' j names the system the user changed, using the codes 0 XYZ, 1 L*a*b*, 2 L*u*v*, 3 xyz, 4 RGB
    ''' and 5 CMYK; that system's bars are left alone and the other five are rewritten.
    ''' </summary>
    Private Sub Set_Value(ByVal j As Integer)
        Try
            ' Every scrollbar written below raises its ValueChanged handler; with this flag set
            ' those handlers only update their text boxes, and TextValueChanged returns at once.
            IsSystem = True
            ' The changed system is first turned back into XYZ, from which the others are set.
            If j = 1 Then XYZ = Rechner.Lab_To_XYZ(Lab(0), Lab(1), Lab(2), XYZn(0), XYZn(2))
            If j = 2 Then XYZ = Rechner.Luv_To_XYZ(Luv, XYZn(0), XYZn(2))
            If j = 3 Then XYZ = New Double() {kxyz(0) * GSumme, kxyz(1) * GSumme, kxyz(2) * GSumme}
            If j = 4 Then XYZ_From_RGB(RGB)
            If j = 5 Then XYZ_From_RGB(RGB_From_CMYK())
            ' Order matters in every branch: chromaticity is set before SetLuv, which reads kxyz,
            ' and RGB before SetCMYK, which converts the RGB array. In branch 3 kxyz is itself the
            ' input, and in branch 4 RGB is.
            If j = 0 Then
                Setkxyz()
                setLab()
                SetLuv()
                SetRGB()
                SetCMYK()
            End If
            If j = 1 Then
                ' SetGXYZ runs first so that its clamping of XYZ to 0.01..130 also applies to
                ' every conversion that follows.
                SetGXYZ()
                Setkxyz()
                SetLuv()
                SetRGB()
                SetCMYK()
            End If
            If j = 2 Then
                SetGXYZ()
                Setkxyz()
                setLab()
                SetRGB()
                SetCMYK()
            End If
            If j = 3 Then
                SetGXYZ()
                setLab()
                SetLuv()
                SetRGB()
                SetCMYK()
            End If
            If j = 4 Then
                SetGXYZ()
                Setkxyz()
                setLab()
                SetLuv()
                SetCMYK()
            End If
            If j = 5 Then
                SetGXYZ()
                Setkxyz()
                setLab()
                SetLuv()
                SetRGB()
            End If
            ' Updates the preview swatch once all text boxes carry the new values.
            SetColor()
            IsSystem = False
        Catch ex As Exception
            WriteError("Sub Set_Value, j = " & j.ToString(CI), ex)
        End Try
    End Sub
    'Ausgabe der RGB-Werte in den Scrollbars
    Private Sub SetRGB()
        ' Replaces the RGB array with the conversion of the current XYZ before the bars are set.
        RGB_From_XYZ()
        sbR.Value = RGB(0) 'RGB
        sbG.Value = RGB(1)
        sbB.Value = RGB(2)
    End Sub

    'Ausgabe der CMYK-Werte in den Scrollbars
    Private Sub SetCMYK()
        ' Takes the RGB array, so it has to follow SetRGB or an RGB edit.
        CMYK_From_RGB()
        sbC.Value = CInt(CMYK(0) * 10D) 'CMYK
        sbM.Value = CInt(CMYK(1) * 10D)
        sbY.Value = CInt(CMYK(2) * 10D)
        sbK.Value = CInt(CMYK(3) * 10D)
    End Sub

    'Ausgabe der L*u*v*-Werte in den Scrollbars
    Private Sub SetLuv()
        ' Clamping changes the stored L*u*v* too, so values beyond the bar ranges are kept at the
        ' limits, not at the computed values.
        Luv_From_xyz()
        ' Same limits as for L*a*b*, so the values fit sbL2, sbus and sbvs.
        If Luv(0) > 100D Then Luv(0) = 100
        If Luv(1) > 130D Then Luv(1) = 130
        If Luv(2) > 130D Then Luv(2) = 130
        If Luv(1) < -130D Then Luv(1) = -130
        If Luv(2) < -130D Then Luv(2) = -130
        sbL2.Value = CInt(Luv(0) * 10D)
        sbus.Value = CInt(Luv(1) * 10D)
        sbvs.Value = CInt(Luv(2) * 10D)
    End Sub

    'Ausgabe der L*a*b*-Werte in den Scrollbars
    Private Sub setLab()
        Lab_From_XYZ()
        ' L* is clamped to 100 to fit sbL1 (1000 tenths), a* and b* to ±130 to fit sbas and sbbs
        ' (±1300 tenths). Y above the white's Y gives L* above 100.
        If Lab(0) > 100D Then Lab(0) = 100
        If Lab(1) > 130D Then Lab(1) = 130
        If Lab(2) > 130D Then Lab(2) = 130
        If Lab(1) < -130D Then Lab(1) = -130
        If Lab(2) < -130D Then Lab(2) = -130
        sbL1.Value = CInt(Lab(0) * 10D) 'L*a*b*
        sbas.Value = CInt(Lab(1) * 10D)
        sbbs.Value = CInt(Lab(2) * 10D)
    End Sub

    'Ausgabe der XYZ-Werte in den Scrollbars
    Private Sub SetGXYZ()
        ' The clamps keep XYZ within the sbGX..sbGZ range of 1 to 13000 hundredths and, because
        ' they change XYZ itself, also limit what is converted afterwards.
        If XYZ(0) < 0.01 Then XYZ(0) = 0.01
        If XYZ(1) < 0.01 Then XYZ(1) = 0.01
        If XYZ(2) < 0.01 Then XYZ(2) = 0.01
        If XYZ(0) > 130D Then XYZ(0) = 130
        If XYZ(1) > 130D Then XYZ(1) = 130
        If XYZ(2) > 130D Then XYZ(2) = 130
        sbGX.Value = CInt(XYZ(0) * 100D)
        sbGY.Value = CInt(XYZ(1) * 100D)
        sbGZ.Value = CInt(XYZ(2) * 100D)
    End Sub

    'Ausgabe der xyz-Werte in den Scrollbars kz sbkz ist jeweils nur eine dieser Bezeichnungen möglich
    Private Sub Setkxyz()
        ' Chromaticity in thousandths, e.g. x = 0.3127 gives 313 after CInt rounding.
        xyz_From_XYZ()
        sbkx.Value = CInt(kxyz(0) * 1000D)
        sbky.Value = CInt(kxyz(1) * 1000D)
        sbkz.Value = CInt(kxyz(2) * 1000D)
    End Sub

#Region "Farbeinstellung"

    Private Sub Lab_From_XYZ()
        ' L*a*b* relative to the reference white, of which only X and Z are passed.
        Lab = Rechner.XYZ_To_Lab(XYZ, XYZn(0), XYZn(2))
    End Sub

    Private Sub xyz_From_XYZ()
        Try
            ' Chromaticity = each component divided by X+Y+Z; e.g. (20, 30, 50) gives (0.2, 0.3,
            ' 0.5).
            Dim Summe As Double = XYZ(0) + XYZ(1) + XYZ(2)
            kxyz(0) = XYZ(0) / Summe
            kxyz(1) = XYZ(1) / Summe
            kxyz(2) = XYZ(2) / Summe
        Catch ex As Exception
            WriteError("Sub xyz_From_XYZ", ex)
        End Try
    End Sub

    Private Sub Luv_From_xyz()
        ' L* is the same in L*a*b* and L*u*v*, so the L*a*b* conversion supplies L*, and its a*
        ' and b* are then overwritten with u* and v*.
        Luv = Rechner.XYZ_To_Lab(XYZ, XYZn(0), XYZn(2))
        ' u* and v* come from the chromaticities x, y of the colour and of the white together with
        ' L*; the first two returned values are u* and v*.
        Dim values() As Double = Rechner.Get_uv_Stern(kxyz(0), kxyzn(0), kxyz(1), kxyzn(1), Luv(0), 0, 0, 0)
        Luv(1) = values(0)
        Luv(2) = values(1)
    End Sub

    Private Sub RGB_From_XYZ()
        ' Replaces the RGB array with a new array from the calculator.
        RGB = Rechner.XYZ_To_RGB(XYZ(0), XYZ(1), XYZ(2))
    End Sub

    Private Sub CMYK_From_RGB()
        CMYK = Rechner.RGB_To_CMYK(RGB(0), RGB(1), RGB(2))
    End Sub

    Private Sub XYZ_From_RGB(ByVal vrgb() As Integer)
        ' The given triple need not be the RGB field; the CMYK handlers pass a converted triple
        ' directly.
        XYZ = Rechner.RGB_To_XYZ(vrgb)
    End Sub

    Private Function RGB_From_CMYK() As Integer()
        ' Returns the converted triple without storing it in RGB.
        Return Rechner.CMYK_To_RGB(CMYK)
    End Function
#End Region

    Private Sub cmdBeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Re-applies the scrollbar maxima set at load time.
        SetMax()
    End Sub
    Private Sub txtR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtR.TextChanged
        ' Every text box handler passes its own limits and system code to TextValueChanged; these
        ' limits are in real units, while the scrollbars work in scaled units.
        If IsActivated Then TextValueChanged(txtR, 0, 255, 4)
    End Sub
    Private Sub txtG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtG.TextChanged
        If IsActivated Then TextValueChanged(txtG, 0, 255, 4)
    End Sub
    Private Sub txtB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtB.TextChanged
        If IsActivated Then TextValueChanged(txtB, 0, 255, 4)
    End Sub
    Private Sub txtL1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtL1.TextChanged
        If IsActivated Then TextValueChanged(txtL1, 0, 100, 1)
    End Sub
    Private Sub txtL2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtL2.TextChanged
        If IsActivated Then TextValueChanged(txtL2, 0, 100, 2)
    End Sub
    Private Sub txtC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtC.TextChanged
        If IsActivated Then TextValueChanged(txtC, 0, 100, 5)
    End Sub
    Private Sub txtM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtM.TextChanged
        If IsActivated Then TextValueChanged(txtM, 0, 100, 5)
    End Sub
    Private Sub txtY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtY.TextChanged
        If IsActivated Then TextValueChanged(txtY, 0, 100, 5)
    End Sub
    Private Sub txtK_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtK.TextChanged
        If IsActivated Then TextValueChanged(txtK, 0, 100, 5)
    End Sub
    Private Sub txtkx_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtkx.TextChanged
        If IsActivated Then TextValueChanged(txtkx, 0, 1, 3)
    End Sub
    Private Sub txtky_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtky.TextChanged
        If IsActivated Then TextValueChanged(txtky, 0, 1, 3)
    End Sub
    Private Sub txtkz_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtkz.TextChanged
        If IsActivated Then TextValueChanged(txtkz, 0, 1, 3)
    End Sub
    Private Sub txtas_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtas.TextChanged
        If IsActivated Then TextValueChanged(txtas, -130, 130, 1)
    End Sub
    Private Sub txtbs_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtbs.TextChanged
        If IsActivated Then TextValueChanged(txtbs, -130, 130, 1)
    End Sub
    Private Sub txtus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtus.TextChanged
        If IsActivated Then TextValueChanged(txtus, -130, 130, 2)
    End Sub
    Private Sub txtvs_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtvs.TextChanged
        If IsActivated Then TextValueChanged(txtvs, -130, 130, 2)
    End Sub
    Private Sub txtGX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGX.TextChanged
        ' XYZ text accepts 0 even though the sbGX bar stops at 0.01; SetGXYZ is not called for
        ' code 0, so a typed 0 stays in XYZ.
        If IsActivated Then TextValueChanged(txtGX, 0, 130, 0)
    End Sub
    Private Sub txtGY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGY.TextChanged
        If IsActivated Then TextValueChanged(txtGY, 0, 130, 0)
    End Sub
    Private Sub txtGZ_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGZ.TextChanged
        If IsActivated Then TextValueChanged(txtGZ, 0, 130, 0)
    End Sub
End Class
