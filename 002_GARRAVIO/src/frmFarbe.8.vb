' Helper routines of the colour-measurement form that turn the stored per-sample colour arrays
' into text and keep the controls in step. GetAllReport and GetICUMSACuvette build report strings
' from arrays indexed by the sample number Dif. Set_New_Value writes the main result label for the
' scale picked in lstFarbmessung. Check_NULL caps one sample's X, Y, Z in FF at a white-point
' value chosen by lstLicht and rbt2Grad. Most choices hinge on the selected indices of
' lstFarbmessung, lstLicht and lstIntegration, so reordering those list items changes what these
' routines compute. Disablen and Enablen lock and unlock the controls as a pair, and the selected
' favourite decides which settings stay locked.
Imports System.Globalization
Imports System.Text
Imports System.Drawing.Drawing2D


Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form


#Region "FormTools"

    ''' <summary>
    ''' Builds the secondary-results block of the report for sample Dif. It lists every colour scale
    ''' except the one chosen in lstFarbmessung, which is already the main result, and prints values
    ''' equal to -99 as "[---]". The text starts with two line breaks and ends with an empty line.
    ''' On an exception the error is logged and the text built so far is still returned.
    ''' </summary>
    Private Function GetAllReport(ByVal Dif As Integer) As String
        Dim MyReport As New StringBuilder(1000)
        Dim SWert As String = String.Empty
        MyReport.Append(vbCrLf)
        MyReport.Append(vbCrLf)
        Try
            ' Report labels are taken in the protocol language. SetFormLanguage after the Try
            ' switches back, and it runs even when an exception was caught, so the form is left in
            ' its own language.
            Me.MyParent.SetProtocolLanguage()
            ' Each block is skipped when its own list entry is the selected one, so the item index
            ' used in each block must match that entry's position in lstFarbmessung.
            If Not Me.lstFarbmessung.SelectedIndex = 5 Then
                MyReport.Append(Me.lstFarbmessung.Items(5).ToString + " ASTM D 5386-05 = ")
                If PtCoFarbZahl(Dif) > -99 Then
                    ' Values under 5 are flagged. For example, 3.2 is written as "< 5 !, (3.2)
                    ' mg/l Pt", while 12 is written as "12 mg/l Pt".
                    If PtCoFarbZahl(Dif) < 5 Then
                        MyReport.Append("< 5 !, (" + PtCoFarbZahl(Dif).ToString(Me.CI) + ") mg/l Pt")
                    Else
                        MyReport.Append(PtCoFarbZahl(Dif).ToString(Me.CI) + " mg/l Pt")
                    End If
                Else
                    MyReport.Append("[---]")
                End If
                MyReport.Append(vbCrLf)
            End If

            If Not Me.lstFarbmessung.SelectedIndex = 6 Then
                MyReport.Append(Me.lstFarbmessung.Items(6).ToString + " = ")
                ' The Gardner number is printed only within 1 to 18; outside that range only the
                ' bound is written, so 0.4 gives "< 1" and 19.2 gives "> 18".
                If GardnerFarbzahl(Dif) < 1 Or GardnerFarbzahl(Dif) > 18 Then
                    If GardnerFarbzahl(Dif) < 1 Then
                        MyReport.Append("< 1")
                    Else
                        MyReport.Append("> 18")
                    End If
                Else
                    MyReport.Append(GardnerFarbzahl(Dif).ToString(Me.CI))
                    ' The bracketed figure comes from element 0 of GardnerFehler, not from element
                    ' Dif, and it is added only when positive.
                    If GardnerFehler(0) > 0 Then
                        MyReport.Append(" (" + GardnerFehler(0).ToString(Me.CI) + ")")
                    End If
                End If
                MyReport.Append(vbCrLf)
            End If

            If Not Me.lstFarbmessung.SelectedIndex = 8 Then
                MyReport.Append(Me.lstFarbmessung.Items(8).ToString + " = ")
                If IodFarbZahl(Dif) > -99 Then
                    MyReport.Append(IodFarbZahl(Dif).ToString(Me.CI) + " mg/100ml I2")
                Else
                    MyReport.Append("[---] mg/100ml I2")
                End If
                MyReport.Append(vbCrLf)
            End If

            If Not Me.lstFarbmessung.SelectedIndex = 7 Then
                ' SayboltString carries its own label, so it is written as is after trimming. A
                ' string of 32 characters or fewer is replaced by the placeholder.
                If SayboltString(Dif).Length > 32 Then
                    MyReport.Append(SayboltString(Dif).Trim)
                Else
                    MyReport.Append("Saybolt = [---]")
                End If
                MyReport.Append(vbCrLf)
            End If

            ' The -99 test is made on ASTMWert, while the text written comes from ASTMString,
            ' which carries its own label.
            If Not Me.lstFarbmessung.SelectedIndex = Trubgrenze Then
                If ASTMWert(Dif) > -99 Then
                    MyReport.Append(ASTMString(Dif).Trim)
                Else
                    MyReport.Append("ASTM = [---]")
                End If
                MyReport.Append(vbCrLf)
            End If

            If Not Me.lstFarbmessung.SelectedIndex = 14 Then
                MyReport.Append(Me.lstFarbmessung.Items(14).ToString + " = ")
                If YI(Dif) <> -99 Then
                    MyReport.Append(YI(Dif).ToString(Me.CI))
                Else
                    MyReport.Append("[---]")
                End If
                MyReport.Append(vbCrLf)
            End If

            If Not Me.lstFarbmessung.SelectedIndex = 15 Then
                MyReport.Append(Me.lstFarbmessung.Items(15).ToString + " = ")
                If HI(Dif) <> -99 Then
                    MyReport.Append(HI(Dif).ToString(Me.CI))
                Else
                    MyReport.Append("[---]")
                End If
                MyReport.Append(vbCrLf)
            End If

            ' This block has no -99 test, so L99, a99 and b99 are always passed to SFN.
            If Not Me.lstFarbmessung.SelectedIndex = 18 Then
                MyReport.Append(Me.lstFarbmessung.Items(18).ToString + " : ")
                MyReport.Append("L99 = " + Me.MyParent.SFN(L99(Dif)) + " , ")
                MyReport.Append("a99 = " + Me.MyParent.SFN(a99(Dif)) + " , ")
                MyReport.Append("b99 = " + Me.MyParent.SFN(b99(Dif)))
                MyReport.Append(vbCrLf)
            End If

            If Not Me.lstFarbmessung.SelectedIndex = 19 Then
                MyReport.Append(Me.lstFarbmessung.Items(19).ToString + " : ")
                ' All three parts test DXYZ(0), so when DX is -99 the placeholders are written for
                ' DY and DZ as well, whatever their own values.
                If Not DXYZ(0)(Dif) = -99 Then
                    ' Each value is followed by whatever GetError returns for the matching entry
                    ' of the d-prefixed array.
                    SWert = Me.MyParent.GetError(dDXYZ(0)(Dif))
                    MyReport.Append("DX = " + Me.MyParent.SFN(DXYZ(0)(Dif)) + " " + SWert + ", ")
                Else
                    MyReport.Append("DX = ---  , ")
                End If
                If Not DXYZ(0)(Dif) = -99 Then
                    SWert = Me.MyParent.GetError(dDXYZ(1)(Dif))
                    MyReport.Append("DY = " + Me.MyParent.SFN(DXYZ(1)(Dif)) + " " + SWert + ", ")
                Else
                    MyReport.Append("DY = --- , ")
                End If
                If Not DXYZ(0)(Dif) = -99 Then
                    SWert = Me.MyParent.GetError(dDXYZ(2)(Dif))
                    MyReport.Append("DZ = " + Me.MyParent.SFN(DXYZ(2)(Dif)) + " " + SWert)
                Else
                    MyReport.Append("DZ = ---")
                End If
                MyReport.Append(vbCrLf)
            End If

            ' This line is left out when lstLicht's index is 8, and the next one when it is 0.
            ' Every value is read for the current cuvette through KuevettenIndex and followed by
            ' the GetError text of the matching f-prefixed entry.
            If Not Me.lstLicht.SelectedIndex = 8 Then
                SWert = Me.MyParent.GetError(Me.fFFFL(0)(Dif)(Me.KuevettenIndex))
                MyReport.Append("X(FL11) = " + Me.MyParent.SFN(Me.FFFL(0)(Dif)(Me.KuevettenIndex)) + " " + SWert + ", ")
                SWert = Me.MyParent.GetError(Me.fFFFL(1)(Dif)(Me.KuevettenIndex))
                MyReport.Append("Y(FL11) = " + Me.MyParent.SFN(Me.FFFL(1)(Dif)(Me.KuevettenIndex)) + " " + SWert + ", ")
                SWert = Me.MyParent.GetError(Me.fFFFL(2)(Dif)(Me.KuevettenIndex))
                MyReport.Append("Z(FL11) = " + Me.MyParent.SFN(Me.FFFL(2)(Dif)(Me.KuevettenIndex)) + " " + SWert + vbCrLf)
            End If

            If Not Me.lstLicht.SelectedIndex = 0 Then
                SWert = Me.MyParent.GetError(Me.fFFA(0)(Dif)(Me.KuevettenIndex))
                MyReport.Append("X(A) = " + Me.MyParent.SFN(Me.FFA(0)(Dif)(Me.KuevettenIndex)) + " " + SWert + ", ")
                SWert = Me.MyParent.GetError(Me.fFFA(1)(Dif)(Me.KuevettenIndex))
                MyReport.Append("Y(A) = " + Me.MyParent.SFN(Me.FFA(1)(Dif)(Me.KuevettenIndex)) + " " + SWert + ", ")
                SWert = Me.MyParent.GetError(Me.fFFA(2)(Dif)(Me.KuevettenIndex))
                MyReport.Append("Z(A) = " + Me.MyParent.SFN(Me.FFA(2)(Dif)(Me.KuevettenIndex)) + " " + SWert + vbCrLf)
            End If

            ' The dev.obs. line is written for every selection and is followed by a blank line
            ' that closes the block.
            SWert = Me.MyParent.GetError(Me.fFFDev(0)(Dif)(Me.KuevettenIndex))
            MyReport.Append("X(dev.obs.) = " + Me.MyParent.SFN(Me.FFDev(0)(Dif)(Me.KuevettenIndex)) + " " + SWert + ", ")
            SWert = Me.MyParent.GetError(Me.fFFDev(1)(Dif)(Me.KuevettenIndex))
            MyReport.Append("Y(dev.obs.) = " + Me.MyParent.SFN(Me.FFDev(1)(Dif)(Me.KuevettenIndex)) + " " + SWert + ", ")
            SWert = Me.MyParent.GetError(Me.fFFDev(2)(Dif)(Me.KuevettenIndex))
            MyReport.Append("Z(dev.obs.) = " + Me.MyParent.SFN(Me.FFDev(2)(Dif)(Me.KuevettenIndex)) + " " + SWert + vbCrLf)
            MyReport.Append(vbCrLf)
        Catch ex As Exception
            Me.WriteError("clsFarbe_Tools, Function GetAllReport, Dif = " + Dif.ToString(Me.CI), ex)
        End Try
        Me.MyParent.SetFormLanguage()
        Return MyReport.ToString
    End Function

    ''' <summary>
    ''' For sample Dif and cuvette j, compares each of X, Y, Z in FF with a reference taken from
    ''' Plab and scales any value above it down to it, writing back into FF in place. Each handled
    ''' lstLicht index has its own pair of Plab columns: the first is used when rbt2Grad is checked,
    ''' the second otherwise.
    ''' </summary>
    Private Sub Check_NULL(ByVal Dif As Integer, ByVal j As Integer)
        'Um Null dividieren zu verhindern, Plab=Weisspunkt aus Weissstandardspektrum übernehmen
        Dim Normantwort(2) As Double
        Try
            ' Index 7 leaves FF unchanged. Any index not handled below also leaves Normantwort at
            ' 0, so nothing is scaled.
            If Me.lstLicht.SelectedIndex = 7 Then
                Exit Sub
            End If

            If Me.lstLicht.SelectedIndex = 0 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(4)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(4)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(4)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(5)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(5)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(5)
                End If
            End If

            If Me.lstLicht.SelectedIndex = 2 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(2)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(2)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(2)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(3)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(3)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(3)
                End If
            End If

            If Me.lstLicht.SelectedIndex = 1 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(0)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(0)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(0)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(1)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(1)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(1)
                End If
            End If

            If Me.lstLicht.SelectedIndex = 3 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(6)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(6)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(6)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(7)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(7)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(7)
                End If
            End If

            If Me.lstLicht.SelectedIndex = 4 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(8)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(8)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(8)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(9)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(9)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(9)
                End If
            End If

            If Me.lstLicht.SelectedIndex = 5 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(Trubgrenze)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(Trubgrenze)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(Trubgrenze)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(11)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(11)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(11)
                End If
            End If

            If Me.lstLicht.SelectedIndex = 8 Then
                If Me.rbt2Grad.Checked Then
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(12)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(12)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(12)
                Else
                    Normantwort(0) = FF(0)(Dif)(j) / Plab(0)(13)
                    Normantwort(1) = FF(1)(Dif)(j) / Plab(1)(13)
                    Normantwort(2) = FF(2)(Dif)(j) / Plab(2)(13)
                End If
            End If

            ' Index 6 uses a fixed reference of 100 for all three components, with no Plab column
            ' and no rbt2Grad distinction.
            If Me.lstLicht.SelectedIndex = 6 Then
                Normantwort(0) = FF(0)(Dif)(j) / 100
                Normantwort(1) = FF(1)(Dif)(j) / 100
                Normantwort(2) = FF(2)(Dif)(j) / 100
            End If

            ' Dividing by the ratio FF/Plab sets the component to the reference exactly: FF = 110
            ' and Plab = 100 give Normantwort 1.1, and FF becomes 100. Values at or below the
            ' reference are left alone, so this only caps.
            If Normantwort(0) > 1 Then
                Me.FF(0)(Dif)(j) = FF(0)(Dif)(j) / Normantwort(0)
            End If

            If Normantwort(1) > 1 Then
                Me.FF(1)(Dif)(j) = FF(1)(Dif)(j) / Normantwort(1)
            End If

            If Normantwort(2) > 1 Then
                Me.FF(2)(Dif)(j) = FF(2)(Dif)(j) / Normantwort(2)
            End If

        Catch ex As Exception
            Me.WriteError("clsFarbe_Tools, Sub Check_NULL, Dif = " + Dif.ToString(Me.CI) + " j = " + j.ToString(Me.CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the main result line into lblErgebnis1 for the scale chosen in lstFarbmessung, from
    ''' sample values xyz (X, Y, Z) and from Nxyz. Elements 0 and 1 of Nxyz serve as the white's X
    ''' and Z, and in the u*v* case its Y is taken as 100. Indices other than 0 to 4 leave the label
    ''' unchanged, and after a logged error the label keeps its old text.
    ''' </summary>
    Private Sub Set_New_Value(ByVal xyz() As Double, ByVal Nxyz() As Double)
        Dim L_Stern As Double, a_Stern As Double, b_Stern As Double
        Dim u_Stern, v_Stern As Double, uv_Stern() As Double
        Dim Hunter_L, Hunter_a, Hunter_b As Double
        Dim RealX, RealY, RealZ As Double
        Dim xSchwerpunkt As Double = 0, ySchwerpunkt As Double = 0, zSchwerpunkt As Double = 0
        Try
            If Me.lstFarbmessung.SelectedIndex = 0 Then
                L_Stern = 0
                a_Stern = 0
                b_Stern = 0
                ' The zero assignments above are overwritten at once. a* pairs sample X with
                ' Nxyz(0), and b* pairs sample Z with Nxyz(1); both also use sample Y.
                L_Stern = Farbrechner.Get_L_Stern(xyz(1))
                a_Stern = Farbrechner.Get_a_Stern(xyz(0), Nxyz(0), xyz(1))
                b_Stern = Farbrechner.Get_b_Stern(xyz(1), xyz(2), Nxyz(1))
                Me.lblErgebnis1.Text = "L* = " + Math.Round(L_Stern, 2).ToString(Me.CI) + ", a* = " + Math.Round(a_Stern, 1).ToString(Me.CI) + ", b* = " + Math.Round(b_Stern, 1).ToString(Me.CI)
            End If

            If Me.lstFarbmessung.SelectedIndex = 1 Then
                L_Stern = 0
                u_Stern = 0
                v_Stern = 0
                L_Stern = Math.Round(Farbrechner.Get_L_Stern(xyz(1)), 1)
                ' L* is rounded to one decimal before it is passed on, so u* and v* come from the
                ' rounded value. Element 0 of the result is shown as u* and element 1 as v*. It takes
                ' the chromaticities x, y of the sample and of the white (Xn, Yn = 100, Zn).
                Dim xyY As Double() = clsColor.From_XYZ_To_xyY(xyz), Nxy As Double() = clsColor.From_XYZ_To_xyY(Nxyz(0), 100, Nxyz(1))
                uv_Stern = Farbrechner.Get_uv_Stern(xyY(0), Nxy(0), xyY(1), Nxy(1), L_Stern, 0, 0, 0)
                u_Stern = uv_Stern(0)
                v_Stern = uv_Stern(1)
                Me.lblErgebnis1.Text = "L* = " + Math.Round(L_Stern, 2).ToString(Me.CI) + ", u* = " + Math.Round(u_Stern, 1).ToString(Me.CI) + ", v* = " + Math.Round(v_Stern, 1).ToString(Me.CI)
            End If

            If Me.lstFarbmessung.SelectedIndex = 4 Then
                Hunter_L = 0
                Hunter_a = 0
                Hunter_b = 0
                ' Follows the same pattern as a* and b*, with the extra coefficients kk(0) and
                ' kk(1) passed to the Hunter a and b formulas.
                Hunter_L = clsColor.Get_Hunter_L(xyz(1))
                Hunter_a = clsColor.Get_Hunter_a(xyz(0), Nxyz(0), xyz(1), kk(0))
                Hunter_b = clsColor.Get_Hunter_b(xyz(1), xyz(2), Nxyz(1), kk(1))
                Me.lblErgebnis1.Text = "Hunter L = " + Math.Round(Hunter_L, 2).ToString(Me.CI) + ", a = " + Math.Round(Hunter_a, 1).ToString(Me.CI) + ", b = " + Math.Round(Hunter_b, 1).ToString(Me.CI)
            End If

            If Me.lstFarbmessung.SelectedIndex = 2 Then
                ' Values are rounded to two places here and again to one place for the label, so
                ' the shown text has one decimal.
                RealX = Math.Round(xyz(0), 2)
                RealY = Math.Round(xyz(1), 2)
                RealZ = Math.Round(xyz(2), 2)
                Me.lblErgebnis1.Text = "X = " + Math.Round(RealX, 1).ToString(Me.CI) + ", Y = " + Math.Round(RealY, 1).ToString(Me.CI) + ", Z = " + Math.Round(RealZ, 1).ToString(Me.CI)
            End If

            If Me.lstFarbmessung.SelectedIndex = 3 Then
                Dim Summe As Double
                ' Each chromaticity coordinate is one component over the sum: X = 20, Y = 30, Z =
                ' 50 gives x = 0.2, y = 0.3, z = 0.5. A sum of zero yields NaN from these Double
                ' divisions rather than an exception.
                Summe = xyz(0) + xyz(1) + xyz(2)
                xSchwerpunkt = Math.Round(xyz(0) / Summe, 4)
                ySchwerpunkt = Math.Round(xyz(1) / Summe, 4)
                zSchwerpunkt = Math.Round(xyz(2) / Summe, 4)
                Me.lblErgebnis1.Text = "x = " + Math.Round(xSchwerpunkt, 4).ToString(Me.CI) + ", y = " + Math.Round(ySchwerpunkt, 4).ToString(Me.CI) + ", z = " + Math.Round(zSchwerpunkt, 4).ToString(Me.CI)
            End If
        Catch ex As Exception
            Me.WriteError("clsFarbe_Tools, Sub Set_New_Value", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns exactly 1 for Masse 50, and any other Masse goes through the quadratic, so 25 gives
    ''' about 1.93. The quadratic itself gives about 0.9998 at 50, and the special case makes that
    ''' factor exactly 1.
    ''' </summary>
    Private Shared Function Get_ICUMSA_Factor(ByVal Masse As Double) As Double
        Dim Faktor As Double = 1
        If Masse <> 50 Then
            Faktor = 0.0005382 * Math.Pow(Masse, 2) - 0.07756708 * Masse + 3.5326815
        End If
        Return Faktor
    End Function

    ''' <summary>
    ''' Returns a pair of integers chosen by the lstIntegration index: 0 gives (0, 470), 1 to 4 give
    ''' (20, 420), 5 to 8 give (0, 360), 9 to 12 give (0, 420), and 13 and above give (20, 360).
    ''' With no selection (-1) no range matches and both stay 0.
    ''' </summary>
    Private Function Get_Integral_Startwert() As Integer()
        Dim Result(1) As Integer
        Dim Liste As Integer = Me.lstIntegration.SelectedIndex
        If Liste = 0 Then
            Result(0) = 0
            Result(1) = 470
        End If
        If Liste > 0 And Liste < 5 Then
            Result(0) = 20
            Result(1) = 420
        End If
        If Liste > 4 And Liste < 9 Then
            Result(0) = 0
            Result(1) = 360
        End If
        If Liste > 8 And Liste < 13 Then
            Result(0) = 0
            Result(1) = 420
        End If
        If Liste > 12 Then
            Result(0) = 20
            Result(1) = 360
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Converts X, Y, Z with From_D65_To_C when lstLicht's index is 1, and with From_D50_To_C for
    ''' every other index. It then derives the chromaticities x and y from the result and passes
    ''' them, with the converted Y, to Farbrechner.GetMunsell.
    ''' </summary>
    Private Function GetMunsellColor(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As String
        Dim x1, x2, xcor, ycor, zcor, Summe As Double
        Dim XYZ(2) As Double
        x1 = 0
        x2 = 0
        Try
            If Me.lstLicht.SelectedIndex = 1 Then
                XYZ = Farbrechner.From_D65_To_C(X, Y, Z)
            Else
                XYZ = Farbrechner.From_D50_To_C(X, Y, Z)
            End If
            xcor = XYZ(0)
            ycor = XYZ(1)
            zcor = XYZ(2)
            Summe = xcor + ycor + zcor
            ' If the conversion throws, x1 and x2 stay 0 and XYZ keeps its zero-filled start.
            ' GetMunsell is still called with them after the error is logged.
            x1 = xcor / Summe                                   'Normfarbwertanteil X 
            x2 = ycor / Summe
        Catch ex As Exception
            Me.WriteError("clsFarbe_Tools, Function GetMunsellColor, X = " + X.ToString(Me.CI) + ", Y = " + Y.ToString(Me.CI) + ", Z = " + Z.ToString(Me.CI), ex)
        End Try
        Return Farbrechner.GetMunsell(x1, x2, XYZ(1))
    End Function

    ''' <summary>
    ''' Returns the localized cell label plus a path length chosen from FirstCuvette and the ICUMSA
    ''' value of sample Dif; an empty string means no cell is named.
    ''' </summary>
    Private Function GetICUMSACuvette(ByVal Dif As Integer) As String
        Dim MyReport As New StringBuilder(500)
        Try
            ' With "10", values up to 200 give 50 mm, up to 500 give 20 mm, and above 500 give
            ' nothing. With "14", the three ranges give 50, 20 and 10 mm, so ICUMSA 350 yields the
            ' 20 mm text. With "20" and "50", the range over 200 up to 500 gives nothing, the
            ' lowest range gives 50 and 20 mm respectively, and above 500 gives 10 mm. Any other
            ' FirstCuvette returns an empty string.
            If Me.FirstCuvette = "10" And ICUMSA(Dif) <= 500 Then
                If ICUMSA(Dif) <= 200 Then
                    MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 50 mm")
                Else
                    MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 20 mm")
                End If
            End If
            If Me.FirstCuvette = "14" Then
                If ICUMSA(Dif) <= 500 Then
                    If ICUMSA(Dif) <= 200 Then
                        MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 50 mm")
                    Else
                        MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 20 mm")
                    End If
                Else
                    MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 10 mm")
                End If
            End If
            If Me.FirstCuvette = "20" Then
                If ICUMSA(Dif) <= 500 Then
                    If ICUMSA(Dif) <= 200 Then
                        MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 50 mm")
                    End If
                Else
                    MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 10 mm")
                End If
            End If
            If Me.FirstCuvette = "50" Then
                If ICUMSA(Dif) <= 500 Then
                    If ICUMSA(Dif) <= 200 Then
                        MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 20 mm")
                    End If
                Else
                    MyReport.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") + " 10 mm")
                End If
            End If
        Catch ex As Exception
            Me.WriteError("clsFarbe_Tools, Function GetICUMSACuvette, Dif = " + Dif.ToString(Me.CI), ex)
        End Try
        Return MyReport.ToString
    End Function

    ''' <summary>
    ''' Locks the settings and command controls. If a favourite is selected, its name is added to
    ''' each of the three Reports builders and txtProbe and cmdOK stay usable; without one, those
    ''' two are disabled as well.
    ''' </summary>
    Private Sub Disablen()
        Dim X As Integer
        If Me.lstFavoriten.SelectedIndex > -1 Then
            For X = 0 To 2
                Me.Reports(X).Append("Selected Favorite : " + Me.lstFavoriten.SelectedItem.ToString + vbCrLf)
            Next
        Else
            Me.txtProbe.Enabled = False
            Me.cmdOK.Enabled = False
        End If

        Me.GroupBox1.Enabled = False
        Me.GroupBox2.Enabled = False
        Me.GroupBox4.Enabled = False

        Me.lstFavoriten.Enabled = False
        Me.lstFarbmessung.Enabled = False
        Me.lstKlettFilter.Enabled = False
        Me.chkNeu1.Enabled = False
        Me.txtICUMSA.Enabled = False
        Me.cmdCopy.Enabled = False
        Me.cmdStop.Enabled = False
        Me.cmdNormfarbtafel.Enabled = False
        ' Administrators keep cmdDeleteFromList enabled.
        If Me.MyParent._MN_User.Is_Administrator = False Then
            Me.cmdDeleteFromList.Enabled = False
        End If
        Me.cmdAddToList.Enabled = False
        Me.cmdLöschen.Enabled = False
        Me.cmdPrint.Enabled = False
        Me.cmdSpektrum.Enabled = False
        Me.cmdExcel.Enabled = False
        Me.cmdOpenOffice.Enabled = False
        Me.cmdLIS.Enabled = False

        Me.lblCal2.Enabled = False
        Me.lblCal10.Enabled = False
        Me.lblCal14.Enabled = False
        Me.lblCal20.Enabled = False
        Me.lblCal40.Enabled = False
        Me.lblCal50.Enabled = False

        Me.chkRGB.Enabled = False
        Me.chkKuevettenkennung.Enabled = False
        Me.chkUseList.Enabled = False
        Me.chkPresentReport.Enabled = False
        Me.chkDelta.Enabled = False


    End Sub

    ''' <summary>
    ''' Counterpart of Disablen. The measurement settings, the favourites list and its buttons come
    ''' back only when no favourite is selected, so a chosen favourite keeps its settings locked.
    ''' The remaining command buttons and checkboxes are enabled in either case.
    ''' </summary>
    Private Sub Enablen()
        Dim Liste As Integer = Me.lstFavoriten.SelectedIndex
        If Liste = -1 Then
            Me.GroupBox2.Enabled = True
            Me.GroupBox1.Enabled = True
            Me.GroupBox4.Enabled = True
            Me.chkRGB.Enabled = True
            Me.chkKuevettenkennung.Enabled = True
            Me.lstKlettFilter.Enabled = True
            Me.lstFarbmessung.Enabled = True
            Me.chkLAB.Enabled = True

            Me.lblCal2.Enabled = True
            Me.lblCal10.Enabled = True
            Me.lblCal14.Enabled = True
            Me.lblCal20.Enabled = True
            Me.lblCal40.Enabled = True
            Me.lblCal50.Enabled = True

            Me.lstFavoriten.Enabled = True
            Me.cmdDeleteFromList.Enabled = True
            Me.cmdAddToList.Enabled = True
        End If
        Me.chkUseList.Enabled = True
        Me.chkPresentReport.Enabled = True
        Me.chkNeu1.Enabled = True
        Me.txtICUMSA.Enabled = True
        Me.txtProbe.Enabled = True
        Me.cmdOK.Enabled = True
        Me.cmdCopy.Enabled = True
        ' cmdStop is enabled only when ListTable holds rows.
        If Me.ListTable.Rows.Count > 0 Then
            Me.cmdStop.Enabled = True
        End If
        Me.cmdNormfarbtafel.Enabled = True
        Me.cmdLöschen.Enabled = True
        Me.cmdPrint.Enabled = True
        Me.cmdSpektrum.Enabled = True
        Me.cmdExcel.Enabled = True
        Me.cmdOpenOffice.Enabled = True
        Me.cmdLIS.Enabled = True
        Me.chkDelta.Enabled = True
    End Sub

#End Region

End Class
