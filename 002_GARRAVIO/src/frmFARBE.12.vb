' Computes, for one measurement slot Dif, wavelength sums over ten cuvette columns under four
' weightings: Strahlung, StrahlungFL11, StrahlungA, and Strahlung with the DevObserver curve
' subtracted. Scanauswertung first resets the white-point totals and every sum at Dif, then
' rebuilds column 6 of Trans2 and fTrans2 from the KuevettenIndex column. It integrates either
' point by point or in steps of the interval, scales the sums, derives the normalised Fn values,
' clamps the sums to the white point and computes densities. Only then does it run the chain of
' Calculate* steps. Calculation errors are logged without stopping the later block, which
' refreshes the report text, the export and the controls.
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region "Funktionen von klsColor"
    ''' <summary>
    ''' Dif selects the middle index of every per-measurement array written here, so entries for
    ''' other Dif values are left as earlier calls set them.
    ''' </summary>
    Friend Sub Scanauswertung(ByVal Dif As Integer)
        Dim Startwert As Integer
        Dim Endwert As Integer
        Endwert = MaxRowIndex
        Dim x As Integer
        Dim z As Integer
        Dim x1 As Double = 0
        Dim y1 As Double = 0
        Dim i As Integer = 0
        Dim Dicke As Double
        Dim j As Integer

        ' ActPos is set before the Try, so it holds Dif even if the calculation later throws.
        ActPos = Dif ' Aktuelle Position
        kk = Me.getK   'Konstante K einlesen

        Try
            Startwert = 0
            ' Get_Integral_Startwert returns a pair: index 0 is the first row and index 1 the last
            ' row of the wavelength loops. Both bounds are inclusive, and together they replace
            ' the MaxRowIndex default set above.
            Dim Integral_Parameters() As Integer = Me.Get_Integral_Startwert
            Startwert = Integral_Parameters(0)
            Endwert = Integral_Parameters(1)

            ' Every white-point total and normalising factor is zeroed because the loops below
            ' only add to them; without this a second call would add onto the previous
            ' measurement's totals.
            Xn = 0
            Yn = 0
            Zn = 0
            CIEFaktor = 0
            XnFL11 = 0
            YnFL11 = 0
            ZnFL11 = 0
            CIEFaktorFL11 = 0
            XnDev = 0
            YnDev = 0
            ZnDev = 0
            CIEFaktorDev = 0
            XnA = 0
            YnA = 0
            ZnA = 0
            CIEFaktorA = 0

            ' Cuvette columns 0 to 9 are cleared at slot Dif in each sum array and in its
            ' f-prefixed partner, since the integration loops accumulate into them.
            For x = 0 To 9
                Me.FF(0)(Dif)(x) = 0 'X
                Me.FF(1)(Dif)(x) = 0 'Y
                Me.FF(2)(Dif)(x) = 0 'Z
                'Standartabweichung
                Me.fFF(0)(Dif)(x) = 0
                Me.fFF(1)(Dif)(x) = 0
                Me.fFF(2)(Dif)(x) = 0

                'Berechnung CIE-Zahlen FlashLight (11° Farbvaleur)
                Me.FFFL(0)(Dif)(x) = 0 'X
                Me.FFFL(1)(Dif)(x) = 0 'Y
                Me.FFFL(2)(Dif)(x) = 0 'Z
                'Standartabweichung
                Me.fFFFL(0)(Dif)(x) = 0
                Me.fFFFL(1)(Dif)(x) = 0
                Me.fFFFL(2)(Dif)(x) = 0

                'Berechnung CIE-Zahlen Lichtart A
                Me.FFA(0)(Dif)(x) = 0 'X
                Me.FFA(1)(Dif)(x) = 0 'Y
                Me.FFA(2)(Dif)(x) = 0 'Z
                'Standartabweichung
                Me.fFFA(0)(Dif)(x) = 0
                Me.fFFA(1)(Dif)(x) = 0
                Me.fFFA(2)(Dif)(x) = 0

                'Deviation
                Me.FFDev(0)(Dif)(x) = 0
                Me.FFDev(1)(Dif)(x) = 0
                Me.FFDev(2)(Dif)(x) = 0
                'Standartabweichung
                Me.fFFDev(0)(Dif)(x) = 0 'X
                Me.fFFDev(1)(Dif)(x) = 0 'Y
                Me.fFFDev(2)(Dif)(x) = 0 'Z
            Next

            'Faktorisierung der Strahlung bei Küvetten größer 10mm
            Dicke = MyParent._Color_Settings.RGBThickness
            If Dicke = 0 Then
                Dicke = Val(Me.FirstCuvette)
            Else
                Dicke = Dicke + 10
            End If

            'Prüfen auf Messung mit und ohne KM Referenz
            For j = 0 To 9
                If Trans2(470)(j) = 0 Then Trans2(470)(j) = Trans2(469)(j)
                If fTrans2(470)(j) = 0 Then fTrans2(470)(j) = fTrans2(469)(j)
            Next


            ' Column 6 of Trans2 and fTrans2 is overwritten here with values derived from the
            ' KuevettenIndex column and the path in Dicke. Its own measured data is lost, and
            ' the cuvette loops below integrate this derived column instead. The error keeps the
            ' relative error of the source: a source of 0.5 with error 0.01 and a derived value of
            ' 0.25 give 0.005. A source of exactly 0 avoids the division, and its error is copied
            ' unscaled.
            For i = Startwert To Endwert  'WellenlängenSchleife
                Me.Trans2(i)(6) = Me.GetRadiation(Me.Trans2(i)(KuevettenIndex), Dicke)
                If Me.Trans2(i)(KuevettenIndex) <> 0 Then
                    Me.fTrans2(i)(6) = Me.Trans2(i)(6) / Me.Trans2(i)(KuevettenIndex) * Me.fTrans2(i)(KuevettenIndex) 'berechnung rel. Fehler
                Else
                    Me.fTrans2(i)(6) = Me.fTrans2(i)(KuevettenIndex)
                End If
            Next i
            ' The fill is repeated for column 6 because the loop above has just rewritten that
            ' column, and the earlier fill no longer applies to it.
            If Me.Trans2(470)(6) = 0 Then Me.Trans2(470)(6) = Me.Trans2(469)(6)
            If Me.fTrans2(470)(6) = 0 Then Me.fTrans2(470)(6) = Me.fTrans2(469)(6)

            'Integrationsschritt
            Dim Intervall = Me.Get_Integral_Interval()
            Dim StrahlungX As Double = 0
            Dim StrahlungFL11X As Double = 0
            Dim StrahlungAX As Double = 0

            Dim fTX() As Double = {0, 0, 0}
            ' Here the illuminant arrays are used as they are, i.e. with a width of 1. The
            ' white-point totals Xn, Yn and Zn use no transmission, so they equal the sums a
            ' sample with transmission 1 at every row would give.
            If Intervall = 1 Then
                For i = Startwert To Endwert    'WellenlängenSchleife
                    'X
                    Me.Xn = Me.Xn + Me.SpektralWerte(i)(0) * Me.Strahlung(i)
                    'Y
                    Me.Yn = Me.Yn + Me.SpektralWerte(i)(1) * Me.Strahlung(i)
                    'Z
                    Me.Zn = Me.Zn + Me.SpektralWerte(i)(2) * Me.Strahlung(i)
                    'Lichtart A
                    Me.XnA = Me.XnA + Me.SpektralWerte(i)(0) * Me.StrahlungA(i)
                    Me.YnA = Me.YnA + Me.SpektralWerte(i)(1) * Me.StrahlungA(i)
                    Me.ZnA = Me.ZnA + Me.SpektralWerte(i)(2) * Me.StrahlungA(i)
                    'Flash Light 11° Farbwerte & Dev
                    Me.XnFL11 = Me.XnFL11 + Me.SpektralWerte(i)(0) * Me.StrahlungFL11(i)
                    Me.YnFL11 = Me.YnFL11 + Me.SpektralWerte(i)(1) * Me.StrahlungFL11(i)
                    Me.ZnFL11 = Me.ZnFL11 + Me.SpektralWerte(i)(2) * Me.StrahlungFL11(i)
                    ' The Dev totals are the same sums as Xn, Yn and Zn, but with DevObserver
                    ' subtracted from SpektralWerte before weighting by Strahlung.
                    Me.XnDev = Me.XnDev + (Me.SpektralWerte(i)(0) - Me.DevObserver(i)(0)) * Me.Strahlung(i)
                    Me.YnDev = Me.YnDev + (Me.SpektralWerte(i)(1) - Me.DevObserver(i)(1)) * Me.Strahlung(i)
                    Me.ZnDev = Me.ZnDev + (Me.SpektralWerte(i)(2) - Me.DevObserver(i)(2)) * Me.Strahlung(i)

                    For j = 0 To 9  'Küvettenschleife
                        ' The GardnerTrans factor applies only to column 0, and only when
                        ' lstFarbmessung has index 6 and lstCellMaterial has an entry above the
                        ' first selected. VB And does not short-circuit, so all three tests are
                        ' always evaluated.
                        If j = 0 And lstFarbmessung.SelectedIndex = 6 And lstCellMaterial.SelectedIndex > 0 Then
                            ' GardnerTrans is created lazily with one entry per Strahlung row and
                            ' filled with 1. It is built only once, because IsNothing is false
                            ' afterwards, and it leaves the sums unchanged until its entries hold
                            ' other values.
                            If IsNothing(Me.GardnerTrans) = True Then
                                ReDim Me.GardnerTrans(Me.Strahlung.GetUpperBound(0))
                                Me.GardnerTrans.Initialize()
                                Dim xg As Integer
                                For xg = 0 To Me.GardnerTrans.GetUpperBound(0)
                                    Me.GardnerTrans(xg) = 1
                                Next
                            End If

                            ' Each term is SpektralWerte × Strahlung × Trans2 × GardnerTrans. The
                            ' fFF lines swap Trans2 for fTrans2, so the error is summed linearly
                            ' with exactly the same weights.
                            Me.FF(0)(Dif)(j) = Me.FF(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Strahlung(i) * Me.Trans2(i)(j) * Me.GardnerTrans(i)
                            Me.FF(1)(Dif)(j) = Me.FF(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Strahlung(i) * Me.Trans2(i)(j) * Me.GardnerTrans(i)
                            Me.FF(2)(Dif)(j) = Me.FF(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Strahlung(i) * Me.Trans2(i)(j) * Me.GardnerTrans(i)
                            Me.fFF(0)(Dif)(j) = Me.fFF(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Strahlung(i) * Me.fTrans2(i)(j) * Me.GardnerTrans(i)
                            Me.fFF(1)(Dif)(j) = Me.fFF(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Strahlung(i) * Me.fTrans2(i)(j) * Me.GardnerTrans(i)
                            Me.fFF(2)(Dif)(j) = Me.fFF(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Strahlung(i) * Me.fTrans2(i)(j) * Me.GardnerTrans(i)
                        Else
                            ' Every other column and mode uses the same products without the
                            ' GardnerTrans factor.
                            Me.FF(0)(Dif)(j) = Me.FF(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Strahlung(i) * Me.Trans2(i)(j)
                            Me.FF(1)(Dif)(j) = Me.FF(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Strahlung(i) * Me.Trans2(i)(j)
                            Me.FF(2)(Dif)(j) = Me.FF(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Strahlung(i) * Me.Trans2(i)(j)
                            Me.fFF(0)(Dif)(j) = Me.fFF(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                            Me.fFF(1)(Dif)(j) = Me.fFF(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                            Me.fFF(2)(Dif)(j) = Me.fFF(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                        End If

                        'Flash Light 11° Farbwerte
                        fTX(0) = Me.SpektralWerte(i)(0) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                        fTX(1) = Me.SpektralWerte(i)(1) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                        fTX(2) = Me.SpektralWerte(i)(2) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                        ' The FFFL and FFA sums differ from FF only in the illuminant array
                        ' (StrahlungFL11 or StrahlungA); all of them read the same SpektralWerte
                        ' columns and transmissions.
                        Me.FFFL(0)(Dif)(j) = Me.FFFL(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.StrahlungFL11(i) * Me.Trans2(i)(j)
                        Me.FFFL(1)(Dif)(j) = Me.FFFL(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.StrahlungFL11(i) * Me.Trans2(i)(j)
                        Me.FFFL(2)(Dif)(j) = Me.FFFL(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.StrahlungFL11(i) * Me.Trans2(i)(j)
                        Me.fFFFL(0)(Dif)(j) = Me.fFFFL(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.StrahlungFL11(i) * Me.fTrans2(i)(j)
                        Me.fFFFL(1)(Dif)(j) = Me.fFFFL(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.StrahlungFL11(i) * Me.fTrans2(i)(j)
                        Me.fFFFL(2)(Dif)(j) = Me.fFFFL(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.StrahlungFL11(i) * Me.fTrans2(i)(j)

                        'Berechnung CIE-Zahlen Lichtart A
                        Me.FFA(0)(Dif)(j) = Me.FFA(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.StrahlungA(i) * Me.Trans2(i)(j)
                        Me.FFA(1)(Dif)(j) = Me.FFA(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.StrahlungA(i) * Me.Trans2(i)(j)
                        Me.FFA(2)(Dif)(j) = Me.FFA(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.StrahlungA(i) * Me.Trans2(i)(j)
                        Me.fFFA(0)(Dif)(j) = Me.fFFA(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.StrahlungA(i) * Me.fTrans2(i)(j)
                        Me.fFFA(1)(Dif)(j) = Me.fFFA(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.StrahlungA(i) * Me.fTrans2(i)(j)
                        Me.fFFA(2)(Dif)(j) = Me.fFFA(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.StrahlungA(i) * Me.fTrans2(i)(j)

                        'Regler
                        Me.FFDev(0)(Dif)(j) = Me.FFDev(0)(Dif)(j) + (Me.SpektralWerte(i)(0) - Me.DevObserver(i)(0)) * Me.Strahlung(i) * Me.Trans2(i)(j)
                        Me.FFDev(1)(Dif)(j) = Me.FFDev(1)(Dif)(j) + (Me.SpektralWerte(i)(1) - Me.DevObserver(i)(1)) * Me.Strahlung(i) * Me.Trans2(i)(j)
                        Me.FFDev(2)(Dif)(j) = Me.FFDev(2)(Dif)(j) + (Me.SpektralWerte(i)(2) - Me.DevObserver(i)(2)) * Me.Strahlung(i) * Me.Trans2(i)(j)
                        Me.fFFDev(0)(Dif)(j) = Me.fFFDev(0)(Dif)(j) + (Me.SpektralWerte(i)(0) - Me.DevObserver(i)(0)) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                        Me.fFFDev(1)(Dif)(j) = Me.fFFDev(1)(Dif)(j) + (Me.SpektralWerte(i)(1) - Me.DevObserver(i)(1)) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                        Me.fFFDev(2)(Dif)(j) = Me.fFFDev(2)(Dif)(j) + (Me.SpektralWerte(i)(2) - Me.DevObserver(i)(2)) * Me.Strahlung(i) * Me.fTrans2(i)(j)
                    Next j
                Next i
            Else
                'Integration
                For i = Startwert To Endwert Step Intervall    'Integrationsschleife
                    z = i
                    StrahlungX = Me.Strahlung(z) * Intervall
                    StrahlungFL11X = Me.StrahlungFL11(z) * Intervall
                    StrahlungAX = Me.StrahlungA(z) * Intervall
                    'X
                    Me.Xn = Me.Xn + Me.SpektralWerte(i)(0) * StrahlungX
                    'Y
                    Me.Yn = Me.Yn + Me.SpektralWerte(i)(1) * StrahlungX
                    'Z
                    Me.Zn = Me.Zn + Me.SpektralWerte(i)(2) * StrahlungX
                    'Flash Light 11° Farbwerte
                    Me.XnFL11 = Me.XnFL11 + Me.SpektralWerte(i)(0) * StrahlungFL11X
                    Me.YnFL11 = Me.YnFL11 + Me.SpektralWerte(i)(1) * StrahlungFL11X
                    Me.ZnFL11 = Me.ZnFL11 + Me.SpektralWerte(i)(2) * StrahlungFL11X
                    'Regler
                    Me.XnDev = Me.XnDev + (Me.SpektralWerte(i)(0) - Me.DevObserver(i)(0)) * StrahlungX
                    Me.YnDev = Me.YnDev + (Me.SpektralWerte(i)(1) - Me.DevObserver(i)(1)) * StrahlungX
                    Me.ZnDev = Me.ZnDev + (Me.SpektralWerte(i)(2) - Me.DevObserver(i)(2)) * StrahlungX

                    'Berechnung CIE-Zahlen KÜVETTENSCHLEIFE
                    For j = 0 To 9
                        ' These are the same per-cuvette sums as in the point-by-point branch,
                        ' with the step width already folded into StrahlungX, StrahlungFL11X and
                        ' StrahlungAX.
                        Me.FF(0)(Dif)(j) = Me.FF(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Trans2(i)(j) * StrahlungX
                        Me.FF(1)(Dif)(j) = Me.FF(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Trans2(i)(j) * StrahlungX
                        Me.FF(2)(Dif)(j) = Me.FF(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Trans2(i)(j) * StrahlungX

                        Me.fFF(0)(Dif)(j) = Me.fFF(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.fTrans2(i)(j) * StrahlungX
                        Me.fFF(1)(Dif)(j) = Me.fFF(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.fTrans2(i)(j) * StrahlungX
                        Me.fFF(2)(Dif)(j) = Me.fFF(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.fTrans2(i)(j) * StrahlungX

                        'Flash Light 11° Farbwerte
                        Me.FFFL(0)(Dif)(j) = Me.FFFL(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Trans2(i)(j) * StrahlungFL11X
                        Me.FFFL(1)(Dif)(j) = Me.FFFL(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Trans2(i)(j) * StrahlungFL11X
                        Me.FFFL(2)(Dif)(j) = Me.FFFL(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Trans2(i)(j) * StrahlungFL11X

                        Me.fFFFL(0)(Dif)(j) = Me.fFFFL(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.fTrans2(i)(j) * StrahlungFL11X
                        Me.fFFFL(1)(Dif)(j) = Me.fFFFL(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.fTrans2(i)(j) * StrahlungFL11X
                        Me.fFFFL(2)(Dif)(j) = Me.fFFFL(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.fTrans2(i)(j) * StrahlungFL11X

                        'Berechnung CIE-Zahlen Lichtart A
                        Me.FFA(0)(Dif)(j) = Me.FFA(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.Trans2(i)(j) * StrahlungAX
                        Me.FFA(1)(Dif)(j) = Me.FFA(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.Trans2(i)(j) * StrahlungAX
                        Me.FFA(2)(Dif)(j) = Me.FFA(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.Trans2(i)(j) * StrahlungAX

                        Me.fFFA(0)(Dif)(j) = Me.fFFA(0)(Dif)(j) + Me.SpektralWerte(i)(0) * Me.fTrans2(i)(j) * StrahlungAX
                        Me.fFFA(1)(Dif)(j) = Me.fFFA(1)(Dif)(j) + Me.SpektralWerte(i)(1) * Me.fTrans2(i)(j) * StrahlungAX
                        Me.fFFA(2)(Dif)(j) = Me.fFFA(2)(Dif)(j) + Me.SpektralWerte(i)(2) * Me.fTrans2(i)(j) * StrahlungAX

                        Me.FFDev(0)(Dif)(j) = Me.FFDev(0)(Dif)(j) + (Me.SpektralWerte(i)(0) - Me.DevObserver(i)(0)) * Me.Trans2(i)(j) * StrahlungX
                        Me.FFDev(1)(Dif)(j) = Me.FFDev(1)(Dif)(j) + (Me.SpektralWerte(i)(1) - Me.DevObserver(i)(1)) * Me.Trans2(i)(j) * StrahlungX
                        Me.FFDev(2)(Dif)(j) = Me.FFDev(2)(Dif)(j) + (Me.SpektralWerte(i)(2) - Me.DevObserver(i)(2)) * Me.Trans2(i)(j) * StrahlungX
                        Me.fFFDev(0)(Dif)(j) = Me.fFFDev(0)(Dif)(j) + (Me.SpektralWerte(i)(0) - Me.DevObserver(i)(0)) * Me.fTrans2(i)(j) * StrahlungX
                        Me.fFFDev(1)(Dif)(j) = Me.fFFDev(1)(Dif)(j) + (Me.SpektralWerte(i)(1) - Me.DevObserver(i)(1)) * Me.fTrans2(i)(j) * StrahlungX
                        Me.fFFDev(2)(Dif)(j) = Me.fFFDev(2)(Dif)(j) + (Me.SpektralWerte(i)(2) - Me.DevObserver(i)(2)) * Me.fTrans2(i)(j) * StrahlungX
                    Next
                Next i
            End If 'Intervall

            ' The CIEFaktor fields were zeroed at the start and are multiplied into every sum
            ' below. This call must therefore come after both integration loops and must set them,
            ' or every scaled sum becomes 0.
            CalculateNormierung()

            Dim sQG As Double = 0
            ' Scaling is done in place, so running it twice on one slot would apply the factors
            ' twice. FF and fFF use CIEFaktor, the Dev arrays use CIEFaktorDev, FFFL uses
            ' CIEFaktorFL11 and FFA uses CIEFaktorA.
            For j = 0 To 9
                Me.FF(0)(Dif)(j) = Me.CIEFaktor * Me.FF(0)(Dif)(j)
                Me.FF(1)(Dif)(j) = Me.CIEFaktor * Me.FF(1)(Dif)(j)
                Me.FF(2)(Dif)(j) = Me.CIEFaktor * Me.FF(2)(Dif)(j)
                'Standartabweichung
                Me.fFF(0)(Dif)(j) = Me.CIEFaktor * Me.fFF(0)(Dif)(j)
                Me.fFF(1)(Dif)(j) = Me.CIEFaktor * Me.fFF(1)(Dif)(j)
                Me.fFF(2)(Dif)(j) = Me.CIEFaktor * Me.fFF(2)(Dif)(j)

                'Regler
                Me.FFDev(0)(Dif)(j) = Me.CIEFaktorDev * Me.FFDev(0)(Dif)(j)
                Me.FFDev(1)(Dif)(j) = Me.CIEFaktorDev * Me.FFDev(1)(Dif)(j)
                Me.FFDev(2)(Dif)(j) = Me.CIEFaktorDev * Me.FFDev(2)(Dif)(j)
                'Standartabweichung
                Me.fFFDev(0)(Dif)(j) = Me.CIEFaktorDev * Me.fFFDev(0)(Dif)(j)
                Me.fFFDev(1)(Dif)(j) = Me.CIEFaktorDev * Me.fFFDev(1)(Dif)(j)
                Me.fFFDev(2)(Dif)(j) = Me.CIEFaktorDev * Me.fFFDev(2)(Dif)(j)

                'Flashlight 11° Farbvaleur
                Me.FFFL(0)(Dif)(j) = Me.CIEFaktorFL11 * Me.FFFL(0)(Dif)(j)
                Me.FFFL(1)(Dif)(j) = Me.CIEFaktorFL11 * Me.FFFL(1)(Dif)(j)
                Me.FFFL(2)(Dif)(j) = Me.CIEFaktorFL11 * Me.FFFL(2)(Dif)(j)
                'Standartabweichung
                Me.fFFFL(0)(Dif)(j) = Me.CIEFaktorFL11 * Me.fFFFL(0)(Dif)(j)
                Me.fFFFL(1)(Dif)(j) = Me.CIEFaktorFL11 * Me.fFFFL(1)(Dif)(j)
                Me.fFFFL(2)(Dif)(j) = Me.CIEFaktorFL11 * Me.fFFFL(2)(Dif)(j)

                'Lichtart A
                Me.FFA(0)(Dif)(j) = Me.CIEFaktorA * Me.FFA(0)(Dif)(j)
                Me.FFA(1)(Dif)(j) = Me.CIEFaktorA * Me.FFA(1)(Dif)(j)
                Me.FFA(2)(Dif)(j) = Me.CIEFaktorA * Me.FFA(2)(Dif)(j)
                'Standartabweichung
                Me.fFFA(0)(Dif)(j) = Me.CIEFaktorA * Me.fFFA(0)(Dif)(j)
                Me.fFFA(1)(Dif)(j) = Me.CIEFaktorA * Me.fFFA(1)(Dif)(j)
                Me.fFFA(2)(Dif)(j) = Me.CIEFaktorA * Me.fFFA(2)(Dif)(j)

                ' sQG is the sum of the three scaled components of column j, and Fn divides each
                ' component by it: 20, 30 and 50 give 0.2, 0.3 and 0.5.
                sQG = Me.FF(0)(Dif)(j) + Me.FF(1)(Dif)(j) + Me.FF(2)(Dif)(j)

                'CIE Normfarbwerte
                Me.Fn(0)(Dif)(j) = Me.FF(0)(Dif)(j) / sQG
                Me.Fn(1)(Dif)(j) = Me.FF(1)(Dif)(j) / sQG
                Me.Fn(2)(Dif)(j) = Me.FF(2)(Dif)(j) / sQG

                'relat. Fehler
                Me.fFn(0)(Dif)(j) = Me.fFF(0)(Dif)(j) * (Me.FF(1)(Dif)(j) + Me.FF(2)(Dif)(j)) / (sQG) ^ 2
                Me.fFn(0)(Dif)(j) = Me.fFn(0)(Dif)(j) + Me.fFF(1)(Dif)(j) / (sQG) ^ 2
                Me.fFn(0)(Dif)(j) = Me.fFn(0)(Dif)(j) + Me.fFF(2)(Dif)(j) / (sQG) ^ 2
                Me.fFn(0)(Dif)(j) = Me.fFn(0)(Dif)(j) / 2

                Me.fFn(1)(Dif)(j) = Me.fFF(1)(Dif)(j) * (Me.FF(0)(Dif)(j) + Me.FF(2)(Dif)(j)) / (sQG) ^ 2
                Me.fFn(1)(Dif)(j) = Me.fFn(1)(Dif)(j) + Me.fFF(0)(Dif)(j) / (sQG) ^ 2
                Me.fFn(1)(Dif)(j) = Me.fFn(1)(Dif)(j) + Me.fFF(2)(Dif)(j) / (sQG) ^ 2
                Me.fFn(1)(Dif)(j) = Me.fFn(1)(Dif)(j) / 2

                Me.fFn(2)(Dif)(j) = Me.fFF(2)(Dif)(j) * (Me.FF(0)(Dif)(j) + Me.FF(1)(Dif)(j)) / (sQG) ^ 2
                Me.fFn(2)(Dif)(j) = Me.fFn(2)(Dif)(j) + Me.fFF(0)(Dif)(j) / (sQG) ^ 2
                Me.fFn(2)(Dif)(j) = Me.fFn(2)(Dif)(j) + Me.fFF(1)(Dif)(j) / (sQG) ^ 2
                Me.fFn(2)(Dif)(j) = Me.fFn(2)(Dif)(j) / 2
            Next


            'Überprüfung Weiß Referenz X > Xn
            For j = 0 To 9
                If Me.FF(0)(Dif)(j) > Me.Xn Then Me.FF(0)(Dif)(j) = Me.Xn
                If Me.FF(1)(Dif)(j) > Me.Yn Then Me.FF(1)(Dif)(j) = Me.Yn
                If Me.FF(2)(Dif)(j) > Me.Zn Then Me.FF(2)(Dif)(j) = Me.Zn

                'LED
                If Me.FFFL(0)(Dif)(j) > Me.XnFL11 Then Me.FFFL(0)(Dif)(j) = Me.XnFL11
                If Me.FFFL(1)(Dif)(j) > Me.YnFL11 Then Me.FFFL(1)(Dif)(j) = Me.YnFL11
                If Me.FFFL(2)(Dif)(j) > Me.ZnFL11 Then Me.FFFL(2)(Dif)(j) = Me.ZnFL11

                'A
                If Me.FFA(0)(Dif)(j) > Me.XnA Then Me.FFA(0)(Dif)(j) = Me.XnA
                If Me.FFA(1)(Dif)(j) > Me.YnA Then Me.FFA(1)(Dif)(j) = Me.YnA
                If Me.FFA(2)(Dif)(j) > Me.ZnA Then Me.FFA(2)(Dif)(j) = Me.ZnA
                'Dev
                If Me.FFDev(0)(Dif)(j) > Me.XnDev Then Me.FFDev(0)(Dif)(j) = Me.XnDev
                If Me.FFDev(1)(Dif)(j) > Me.YnDev Then Me.FFDev(1)(Dif)(j) = Me.YnDev
                If Me.FFDev(2)(Dif)(j) > Me.ZnDev Then Me.FFDev(2)(Dif)(j) = Me.ZnDev
            Next


            '6.3.2. Absorptionswerte (a)
            Me.DXYZ(0)(Dif) = clsColor.Get_Density(Me.FF(0)(Dif)(Me.KuevettenIndex), Me.Xn)
            Me.DXYZ(1)(Dif) = clsColor.Get_Density(Me.FF(1)(Dif)(Me.KuevettenIndex), Me.Yn)
            Me.DXYZ(2)(Dif) = clsColor.Get_Density(Me.FF(2)(Dif)(Me.KuevettenIndex), Me.Zn)

            'Berechnung relativer Fehler
            Me.dDXYZ(0)(Dif) = clsColor.Get_DeltaDensity(Me.FF(0)(Dif)(Me.KuevettenIndex), Me.fFF(0)(Dif)(Me.KuevettenIndex), Me.Xn)
            Me.dDXYZ(1)(Dif) = clsColor.Get_DeltaDensity(Me.FF(1)(Dif)(Me.KuevettenIndex), Me.fFF(1)(Dif)(Me.KuevettenIndex), Me.Yn)
            Me.dDXYZ(2)(Dif) = clsColor.Get_DeltaDensity(Me.FF(2)(Dif)(Me.KuevettenIndex), Me.fFF(2)(Dif)(Me.KuevettenIndex), Me.Zn)

            ' x1 and y1 are computed from the white-point totals Xn, Yn and Zn, not from the
            ' sample. They are passed on to the whiteness and LUV steps.
            sQG = Me.Xn + Me.Yn + Me.Zn

            'Berechnung des Farbwertes in der xyY - Farbzahlsystem.
            x1 = Me.Xn / sQG
            y1 = Me.Yn / sQG

            ' Every step from here on takes Dif and runs in this fixed order, after scaling,
            ' clamping and the densities. They are reached only if nothing above has thrown.
            Me.CalculateCIELab(Dif)
            '----
            Me.CalculateCIECH(Dif)

            '----
            Me.CalculateCIEWhiteness(Dif, x1, y1)


            Me.CalculateLUV(Dif, x1, y1)
            Me.CheckLUV(Dif)
            Me.CalculateDIN99(Dif)
            Me.CalculateRGBColors(Dif)
            Me.CalculateHunter(Dif)

            '####PHEUR #############

            Me.CalculateDINFärbung(Dif)
            Me.CalculateICUMSA(Dif)
            Me.CalculateBierFarbe(Dif)

            '########################
            Me.CalculateKlett(Dif)
            Me.CalculateGardner(Dif)
            Me.CalculateYI(Dif)
            '######################

            Me.CalculatePhEur(Dif)
            '######################
            Me.CalculateHess(Dif)
            '############
            Me.CalculateIod(Dif)
            Me.CalculatePtCo(Dif)
            Me.CalculateASTM(Dif)
            Me.CalculateSaybolt(Dif)

            Me.CalculateADMI(Dif)

            ' LetztesLicht takes AktuellesLicht only after the calculation chain has completed.
            LetztesLicht = AktuellesLicht

            ' Saving a reference is enabled after each calculation. Deleting one is enabled only
            ' for an administrator when lstRef has more than one item, and this code never
            ' disables it.
            boolSaveRefEnabled = True
            txtRefName.Enabled = True
            lstRef.Enabled = True
            If lstRef.Items.Count > 1 And Me.MyParent._MN_User.Is_Administrator = True Then
                cmdDeleteRef.Enabled = True
            End If

            'MOnitor null werte raus

            For j = 0 To 9
                Me.Check_NULL(Dif, j)
            Next

            ' FlowCellCounter counts only calls that reach the end of the calculation, because an
            ' exception skips this line.
            FlowCellCounter = FlowCellCounter + 1

        Catch ex As Exception
            ' The failure is logged and swallowed, so control continues into the reporting block
            ' below even when the arrays at Dif are only partly computed.
            WriteError("clsFarbe_Tools, Sub Scanauswertung, Dif = " & Dif.ToString(CI), ex)
        End Try
        Try
            ' Reports(0) is cleared so it holds only the latest report, which is appended to
            ' txtReport. Reports(1) collects every report behind a line break, and Reports(2) gets
            ' an extra mode-2 report only when Farbmodus is below 2.
            Reports(0).Remove(0, Reports(0).Length)
            Reports(0).Append(GetReport(MyParent._Color_Settings.Farbmodus, True))
            txtReport.Text &= vbNewLine & Reports(0).ToString
            ' Focus and caret move to the end of the text, so the newly appended report scrolls
            ' into view.
            txtReport.Focus()
            txtReport.SelectionStart = txtReport.TextLength
            txtReport.ScrollToCaret()
            Reports(1).Append(vbNewLine & Reports(0).ToString)
            If MyParent._Color_Settings.Farbmodus < 2 Then Reports(2).Append(vbNewLine & GetReport(2, False))
            ' One export row per measurement (GetReport has already set ExportRowIsSet for the result window).
            ExportMeasurement(Dif)


            ' These state changes and button updates run even if the calculation block failed, as
            ' long as the report and export calls above did not throw.
            AlterName = txtProbe.Text
            IsCalculated = True
            FillDeltaRow(Dif)
            cmdSpektrum.Enabled = True
            cmdExcel.Enabled = True
            ' The OpenOffice button is only ever enabled here, when either office suite is
            ' present; it is never disabled.
            If MyParent._Office_Applications.HasOpenOffice Or MyParent._Office_Applications.HasLibreOffice Then
                cmdOpenOffice.Enabled = True
            End If

            ' Clearing the wait cursor, unchecking chkNeu1 and playing the sound mark the end of
            ' the run. An exception earlier in this block skips them and leaves the cursor state
            ' unchanged.
            Application.UseWaitCursor = False
            chkNeu1.Checked = False
            System.Media.SystemSounds.Asterisk.Play()

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Sub Scanauswertung(II), Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub
#End Region

End Class
