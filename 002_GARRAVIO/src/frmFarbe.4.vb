' Builds the plain-text protocol sections for a color measurement in three color spaces: CIE
' L*u*v*, DIN99 and colorimetric density. Each function fills a StringBuilder and returns it. It
' writes a header once per color space and ColorMode through the HeaderIsWritten flags, then lists
' the values of sample 0, each followed by the error text from MyParent.GetError. When Dif is 1
' and no reference is selected, it also lists sample 1 and the differences between the two
' samples. Only the L*u*v* section also compares sample 0 with ColorRefValues when a reference is
' selected. Every function switches to the protocol language first and back to the form language
' before returning, and each can pass bracketed value triples to SaveExportDataset.
#Region "Imports"
Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Text
#End Region

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region "CIE L*u*v*"
    ''' <summary>
    ''' Dif = 1 adds the second sample (index 1) and the difference block, and Dif &lt; 1 exports
    ''' only sample 0. ColorMode adds lines in steps: above 0 adds chroma and hue, above 1 adds
    ''' saturation and the full difference lines. Because stb is returned after the Catch, an
    ''' exception still yields the text built up to that point.
    ''' </summary>
    Private Function GetCIELuv_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String
        Dim Buffer, Titel, DifText As String, stb As New System.Text.StringBuilder(1000), dSuv, GesErg As Double


        ' dSuv is local and starts at zero, so the reference block can print it even when the
        ' two-sample block did not run.
        Buffer = String.Empty : DifText = String.Empty : dSuv = 0.0

        MyParent.SetProtocolLanguage()
        Titel = "DIN 5033, CIE S 002, " & MyParent._lang.GetLangVal("frmFarbe", "CIE Publication")
        Try
            ' Slot 2 of HeaderIsWritten belongs to L*u*v*, and the inner index is the ColorMode.
            ' The header is written only while that flag is False, so each mode gets it once for
            ' as long as the flag stays True.
            If Not HeaderIsWritten(2)(ColorMode) Then
                stb.Append("CIE 1976 (L*u*v*) Color Space " & MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " " & Titel & vbNewLine)
                HeaderIsWritten(2)(ColorMode) = True
            End If
            MyParent.SetProtocolLanguage()
            ' The "(0)" suffix marks sample 0 only in two-sample delta mode. With a reference
            ' selected, or with delta unchecked, the labels carry no index.
            If chkDelta.Checked And Not RefIsSelected Then DifText = "(0)"
            ' L* and its uncertainty are indexed by sample and then by KuevettenIndex. u*, v*, C,
            ' h and S are indexed by sample only.
            Buffer = MyParent.GetError(fL(0)(KuevettenIndex))
            stb.Append("L*" & Kuerzel & DifText & " : " & MyParent.SFN(LStern(0)(KuevettenIndex)) & " " & Buffer & " ;  ")
            Buffer = MyParent.GetError(fustern(0))
            stb.Append("u*" & Kuerzel & DifText & " : " & MyParent.SFN(ustern(0)) & " " & Buffer & " ;  ")
            Buffer = MyParent.GetError(fvstern(0))
            stb.Append("v*" & Kuerzel & DifText & " : " & MyParent.SFN(vstern(0)) & " " & Buffer & vbNewLine)
            If ColorMode > 0 Then
                Buffer = MyParent.GetError(fcuv(0))
                stb.Append("Cuv*" & Kuerzel & DifText & " : " & MyParent.SFN(cuv(0)) & " " & Buffer & " ;  ")
                ' When chroma is exactly zero the hue angle has no meaning, so a dash is printed
                ' instead of huv.
                If cuv(0) = 0.0 Then
                    stb.Append("huv" & Kuerzel & DifText & " : -  ;  ")
                Else
                    Buffer = MyParent.GetError(fhuv(0))
                    stb.Append("huv" & Kuerzel & DifText & " : " & MyParent.SFN(huv(0)) & "° " & Buffer & " ° ;  ")
                End If
            End If
            If ColorMode > 1 Then
                Buffer = MyParent.GetError(fSuv(0))
                stb.Append("Su,v" & Kuerzel & DifText & " : " & MyParent.SFN(Suv(0)) & " " & Buffer & vbNewLine)
                stb.Append(vbNewLine)
            End If
            ' The result label is only refreshed when item 1 of the measurement list is selected,
            ' and it uses one decimal, so 52.347 shows as "52.3".
            If lstFarbmessung.SelectedIndex = 1 Then
                lblErgebnis1.Text = "L*" & Kuerzel & "= " & Format(LStern(0)(KuevettenIndex), "###0.0") & " ;  "
                lblErgebnis1.Text = lblErgebnis1.Text & "u*" & Kuerzel & "= " & Format(ustern(0), "###0.0") & " ;  "
                lblErgebnis1.Text = lblErgebnis1.Text & "v*" & Kuerzel & "= " & Format(vstern(0), "###0.0")
            End If

            DifText = "(1)"
            Dim syntax As String = String.Empty
            ' The export value is the sample 0 triple in the form "[L;u;v]" built with
            ' MyParent.SFN. It is saved only while ExportRowIsSet is False.
            If Dif < 1 Then
                syntax = "[" & MyParent.SFN(LStern(0)(KuevettenIndex))
                syntax += ";" & MyParent.SFN(ustern(0))
                syntax += ";" & MyParent.SFN(vstern(0)) & "]"
                If ExportRowIsSet = False Then Me.SaveExportDataset(syntax, "L*u*v*")
            End If

            ' The two-sample comparison runs only without a reference. The reference comparison
            ' further down handles the other case.
            If Dif = 1 And Not RefIsSelected Then

                Buffer = MyParent.GetError(fL(1)(KuevettenIndex))
                stb.Append("L*" & Kuerzel & DifText & " : " & MyParent.SFN(LStern(1)(KuevettenIndex)) & " " & Buffer & " ;  ")
                Buffer = MyParent.GetError(fustern(1))
                stb.Append("u*" & Kuerzel & DifText & " : " & MyParent.SFN(ustern(1)) & " " & Buffer & " ;  ")
                Buffer = MyParent.GetError(fvstern(1))
                stb.Append("v*" & Kuerzel & DifText & " : " & MyParent.SFN(vstern(1)) & " " & Buffer & vbNewLine)
                If ColorMode > 0 Then
                    Buffer = MyParent.GetError(fcuv(1))
                    stb.Append("Cuv*" & Kuerzel & DifText & " : " & MyParent.SFN(cuv(1)) & " " & Buffer & " ;  ")
                    If cuv(1) = 0.0 Then
                        stb.Append("huv" & Kuerzel & DifText & " : -  ;  ")
                    Else
                        Buffer = MyParent.GetError(fhuv(1))
                        stb.Append("huv" & Kuerzel & DifText & " : " & MyParent.SFN(huv(1)) & "° " & Buffer & " ° ;  ")
                    End If
                End If
                If ColorMode > 1 Then
                    Buffer = MyParent.GetError(fSuv(1))
                    stb.Append("Su,v" & Kuerzel & DifText & " : " & MyParent.SFN(Suv(1)) & " " & Buffer & vbNewLine)
                End If
                syntax = "[" & MyParent.SFN(LStern(1)(KuevettenIndex))
                syntax += ";" & MyParent.SFN(ustern(1))
                syntax += ";" & MyParent.SFN(vstern(1)) & "]"
                If ExportRowIsSet = False Then SaveExportDataset(syntax, "L*u*v*")


                ' Each difference is sample 1 minus sample 0, rounded to two decimals; for example
                ' ustern 12.5 and 10.25 give du = 2.25. These fields are shared with the rest of
                ' the class.
                du = Round(ustern(1) - ustern(0), 2)
                dv = Round(vstern(1) - vstern(0), 2)
                dCuv = Round(cuv(1) - cuv(0), 2)
                dHuv = Round(huv(1) - huv(0), 2)
                dSuv = Round(Suv(1) - Suv(0), 2)


                ' Wraps the hue difference into -180..180. For example, huv(1) = 350 and huv(0) =
                ' 10 give 340, which becomes -20.
                If dHuv > 180.0 Then dHuv = dHuv - 360.0
                If dHuv < -180.0 Then dHuv = dHuv + 360.0
                ' The metric hue difference comes from both chromas and the wrapped angle. dEuv is
                ' the CIE 1976 distance between the two L*u*v* points.
                dHH = Farbrechner.Get_Delta_H(cuv(0), cuv(1), dHuv)
                dEuv = Farbrechner.Delta_E_CIE1976(LStern(0)(KuevettenIndex), ustern(0), vstern(0), LStern(1)(KuevettenIndex), ustern(1), vstern(1))

                ' The uncertainty of each coordinate difference is the sum of both samples'
                ' uncertainties.
                Dim DfL As Double = fL(0)(KuevettenIndex) + fL(1)(KuevettenIndex)
                Dim Dfu As Double = fustern(0) + fustern(1)
                Dim Dfv As Double = fvstern(0) + fvstern(1)

                ' Propagates the uncertainties into dEuv: each |difference| is weighted by its
                ' uncertainty and the sum is divided by dEuv, and the two factors of 2.0 cancel.
                ' For example, dL = 0, du = 3, dv = 4, Dfu = Dfv = 0.1 and dEuv = 5 give 0.7 / 5 =
                ' 0.14. With dEuv = 0 the Double division gives Infinity or NaN, not an exception.
                GesErg = 2.0 * (Abs(dL) * DfL + Abs(du) * Dfu + Abs(dv) * Dfv)
                GesErg /= 2.0 * dEuv
                Buffer = MyParent.GetError(GesErg)

                stb.Append(vbNewLine)
                stb.Append("dL* : " & dL.ToString(CI) & " ;  du* : " & du.ToString(CI) & " ;  dv* : " & dv.ToString(CI) & " ;  ")
                ' The dEuv lines appear only when both chromas are non-zero and ColorMode is above
                ' 1. With ColorMode 1 or lower the Else branch runs, which prints nothing and only
                ' shows a dash in the label.
                If cuv(0) <> 0.0 And cuv(1) <> 0.0 And ColorMode > 1 Then
                    stb.Append("dCuv* : " & dCuv.ToString(CI) & " ;  dhuv : " & dHuv.ToString(CI) & "°" & vbNewLine)
                    stb.Append("dHuv* : " & dHH.ToString(CI) & " ;  dSu,v : " & dSuv.ToString(CI) & vbNewLine)
                    stb.Append("CIE 1976 dEuv* : " & MyParent.SFN(dEuv) & " " & Buffer & vbNewLine)
                    lblErgebnis1.Text = "dEuv= " & MyParent.SFN(dEuv)
                    If RefIsSelected = False Then If ExportRowIsSet = False Then SaveExportDataset(MyParent.SFN(dEuv), "dE(uv) CIE 1976")
                Else
                    If ColorMode > 1 Then
                        stb.Append("dCuv* : -  ;  dhuv : - " & vbNewLine)
                        stb.Append("dHuv* : -  ;  dSu,v : - " & vbNewLine)
                        stb.Append("CIE 1976 dEuv* : - " & vbNewLine)
                    End If
                    lblErgebnis1.Text = "dEuv*= -"
                End If
            End If

            ' ColorRefValues holds the reference: indices 0, 19, 20, 21, 22 and 23 are matched
            ' with L*, u*, v*, Su,v, Cuv and huv, and 8, 27 and 28 with the uncertainties of L*,
            ' u* and v*. Here the differences are sample 0 minus reference.
            If RefIsSelected = True Then
                dL = Round(LStern(0)(KuevettenIndex) - ColorRefValues(0), 2)
                du = Round(ustern(0) - ColorRefValues(19), 2)
                dv = Round(vstern(0) - ColorRefValues(20), 2)
                dSuv = Round(Suv(0) - ColorRefValues(21), 2)
                dCuv = Round(cuv(0) - ColorRefValues(22), 2)
                dHuv = Round(huv(0) - ColorRefValues(23), 2)

                Dim Dfl As Double = fL(0)(KuevettenIndex) + ColorRefValues(8)
                Dim Dfu As Double = fustern(0) + ColorRefValues(27)
                Dim Dfv As Double = fvstern(0) + ColorRefValues(28)

                dEuv = Farbrechner.Delta_E_CIE1976(ColorRefValues(0), ColorRefValues(19), ColorRefValues(20), _
                                                    LStern(0)(KuevettenIndex), ustern(0), vstern(0))
                ' GesErg is computed from the unrounded uncertainty sums, because the rounding
                ' just below happens afterwards.
                GesErg = 2.0 * (Abs(dL) * Dfl + Abs(du) * Dfu + Abs(dv) * Dfv)
                GesErg /= 2.0 * dEuv
                Dfl = Round(Dfl, 2)
                Dfu = Round(Dfu, 2)
                Dfv = Round(Dfv, 2)
                ' Uses the same -180..180 wrap as the two-sample case. dHH takes the reference
                ' chroma first and the sample chroma second.
                If dHuv > 180.0 Then dHuv = dHuv - 360.0
                If dHuv < -180.0 Then dHuv = dHuv + 360.0
                dHH = Farbrechner.Get_Delta_H(ColorRefValues(22), cuv(0), dHuv)

                ' FehlerStellen on the shared measurement object is set to 1 before the reference
                ' difference lines are formatted.
                MyParent._Messungen.FehlerStellen = 1
                stb.Append(vbNewLine)
                stb.Append("REF : " & lstRef.Text & vbNewLine)
                stb.Append("dL* : " & MyParent.SFN(dL) & " ; du* : " & MyParent.SFN(du) & " ; dv* : " & MyParent.SFN(dv) & vbNewLine)
                ' The chroma check here uses the reference chroma ColorRefValues(22) in place of
                ' sample 1.
                If cuv(0) <> 0.0 And ColorRefValues(22) <> 0.0 And ColorMode > 1 Then
                    stb.Append("dCuv* : " & MyParent.SFN(dCuv) & " ; dhuv : " & MyParent.SFN(dHuv) & "°" & vbNewLine)
                    stb.Append("dHuv* : " & MyParent.SFN(dHH) & " ;  dSu,v : " & MyParent.SFN(dSuv) & vbNewLine)
                    Buffer = MyParent.GetError(GesErg)
                    stb.Append("CIE 1976 dEuv* : " & MyParent.SFN(dEuv) & " " & Buffer & vbNewLine)
                    lblErgebnis1.Text = "dEuv*= " & MyParent.SFN(dEuv)
                    If ExportRowIsSet = False Then SaveExportDataset(MyParent.SFN(dEuv), "dE(uv) CIE 1976")
                Else
                    If ColorMode > 1 Then
                        stb.Append("dCuv* :  -  ; dhuv : - " & dH.ToString(CI) & vbNewLine)
                        stb.Append("dHuv* :  -  ; dSu,v :  - " & vbNewLine)
                        stb.Append("CIE 1976 dEuv* :  - " & vbNewLine)
                    End If
                    lblErgebnis1.Text = "dEuv*= -"
                End If
            End If
            stb.Append(vbNewLine)
        Catch ex As Exception
            ' The log entry includes Dif. Execution continues to restore the form language and
            ' return the partial text.
            Me.WriteError("clsFarbe_Tools, Function GetCIELuv_Report, Dif = " & Dif.ToString(CI), ex)
        End Try
        ' Runs outside the Try, so the form language is restored whether or not an exception
        ' occurred.
        MyParent.SetFormLanguage()
        Return stb.ToString

    End Function
#End Region
#Region "DIN 6176"
    ''' <summary>
    ''' Works like the L*u*v* report, but on the L99, a99, b99, C99 and H99 arrays indexed by
    ''' sample. The dL99, da99, db99, dC99 and dH99 arrays supply the uncertainties. The local dL
    ''' and dH hide any class members of those names, and there is no reference comparison.
    ''' </summary>
    Private Function GetDIN99_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String
        Dim Buffer As String, stb As New System.Text.StringBuilder(1000), DifText As String
        Dim dE, dED, da, db, dH, dL As Double

        Buffer = String.Empty
        DifText = String.Empty
        Try
            ' The whole section, including the label, is produced only when L99(0) is above -99.
            ' Otherwise an empty string is returned.
            If L99(0) > -99.0 Then      'Grenzwert unbekannt (vorher 1000.0)
                ' The label reads position ActPos, while the protocol lines below always read
                ' indices 0 and 1.
                lblErgebnis1.Text = "DIN99 L = " & Math.Round(L99(ActPos), 1).ToString(CI) _
                                    & ", a = " & Math.Round(a99(ActPos), 1).ToString(CI) _
                                    & ", b = " & Math.Round(b99(ActPos), 1).ToString(CI)
                ' Slot 14 of HeaderIsWritten holds the DIN99 header flags per ColorMode.
                If Not HeaderIsWritten(14)(ColorMode) Then
                    MyParent.SetProtocolLanguage()
                    stb.Append("DIN99 (L99 a99 b99) Color Space " & MyParent._lang.GetLangVal("frmFarbe", "CIE According") & " DIN 6176" & vbNewLine)
                    HeaderIsWritten(14)(ColorMode) = True
                End If
                MyParent.SetProtocolLanguage()
                If chkDelta.Checked And Not RefIsSelected Then DifText = "(0)"
                Buffer = MyParent.GetError(dL99(0))
                stb.Append("L99" & Kuerzel & DifText & " : " & MyParent.SFN(L99(0)) & " " & Buffer & " ;  ")
                Buffer = MyParent.GetError(da99(0))
                stb.Append("a99" & Kuerzel & DifText & " : " & MyParent.SFN(a99(0)) & " " & Buffer & " ;  ")
                Buffer = MyParent.GetError(db99(0))
                stb.Append("b99" & Kuerzel & DifText & " : " & MyParent.SFN(b99(0)) & " " & Buffer & vbNewLine)
                If ColorMode > 0 Then
                    Buffer = MyParent.GetError(dC99(0))
                    stb.Append("C99" & Kuerzel & DifText & " : " & MyParent.SFN(C99(0)) & " " & Buffer & " ;  ")
                    If C99(0) = 0.0 Then
                        stb.Append("h99" & Kuerzel & DifText & " : -  ;  ")
                    Else
                        Buffer = MyParent.GetError(dH99(0))
                        stb.Append("h99" & Kuerzel & DifText & " : " & MyParent.SFN(H99(0)) & " " & Buffer & "°;  ")
                    End If
                End If
                stb.Append(vbNewLine)

                ' Sample 0 is exported as "[L99;a99;b99]" only when no second sample is reported.
                If Dif < 1 Then
                    Dim syntax As String = "[" & MyParent.SFN(L99(0))
                    syntax += ";" & MyParent.SFN(a99(0))
                    syntax += ";" & MyParent.SFN(b99(0)) & "]"
                    If Me.ExportRowIsSet = False Then Me.SaveExportDataset(syntax, "DIN99Lab")
                End If
                DifText = "(1)"
                ' Unlike sample 0, the sample 1 lines append the error text right after the value,
                ' with no space in between.
                If Dif = 1 And Not RefIsSelected Then

                    Buffer = MyParent.GetError(dL99(1))
                    stb.Append("L99" & Kuerzel & DifText & " : " & MyParent.SFN(L99(1)) & Buffer & " ;  ")
                    Buffer = MyParent.GetError(da99(1))
                    stb.Append("a99" & Kuerzel & DifText & " : " & MyParent.SFN(a99(1)) & Buffer & " ;  ")
                    Buffer = MyParent.GetError(db99(1))
                    stb.Append("b99" & Kuerzel & DifText & " : " & MyParent.SFN(b99(1)) & Buffer & vbNewLine)
                    If ColorMode > 0 Then
                        Buffer = MyParent.GetError(dC99(1))
                        stb.Append("C99" & Kuerzel & DifText & " : " & MyParent.SFN(C99(1)) & Buffer & " ;  ")
                        If Me.C99(1) = 0.0 Then
                            stb.Append("h99" & Kuerzel & DifText & " : -  ;  ")
                        Else
                            Buffer = MyParent.GetError(dH99(1))
                            stb.Append("h99" & Kuerzel & DifText & " : " & MyParent.SFN(H99(1)) & Buffer & "°;  ")
                        End If
                    End If
                    stb.Append(vbNewLine)
                    Dim syntax As String = "[" & MyParent.SFN(L99(1))
                    syntax += ";" & MyParent.SFN(a99(1))
                    syntax += ";" & MyParent.SFN(b99(1)) & "]"
                    If Me.ExportRowIsSet = False Then Me.SaveExportDataset(syntax, "DIN99Lab")

                    ' The differences are sample 1 minus sample 0, rounded to two decimals, and
                    ' the hue difference is wrapped into -180..180 as in L*u*v*.
                    da = Round(a99(1) - a99(0), 2)
                    db = Round(b99(1) - b99(0), 2)
                    dH = Round(H99(1) - H99(0), 2)
                    dL = Round(L99(1) - L99(0), 2)

                    If dH > 180.0 Then dH = dH - 360.0
                    If dH < -180.0 Then dH = dH + 360.0
                    ' dE is the Euclidean distance between the two DIN99 points, computed with the
                    ' CIE 1976 formula.
                    dE = Farbrechner.Delta_E_CIE1976(L99(0), a99(0), b99(0), L99(1), a99(1), b99(1))

                    Dim df99L As Double = dL99(0) + dL99(1)
                    Dim df99a As Double = da99(0) + da99(1)
                    Dim df99b As Double = db99(0) + db99(1)
                    Dim df99C As Double = dC99(0) + dC99(1)
                    Dim df99H As Double = dH99(0) + dH99(1)

                    ' The uncertainty weighting is the same as for dEuv, but the divisor is the
                    ' distance recomputed from the rounded differences. For example, dL = 0, da =
                    ' 3 and db = 4 give a divisor of 5. A zero distance gives Infinity or NaN.
                    dED = (Abs(dL) * df99L + Abs(da) * df99a + Abs(db) * df99b) / (Math.Sqrt(dL ^ 2 + da ^ 2 + db ^ 2))
                    MyParent._Messungen.FehlerStellen = 1
                    stb.Append(vbNewLine)
                    stb.Append("dL99 : " & MyParent.SFN(dL) & " ;  da99 : " & MyParent.SFN(da) & " ;  db99 : " & MyParent.SFN(db) & " ;  ")
                    ' With both chromas non-zero, dE is printed unrounded through ToString(CI)
                    ' together with its uncertainty. The chroma and hue difference line needs
                    ' ColorMode above 1.
                    If C99(0) <> 0.0 And C99(1) <> 0.0 Then
                        If ColorMode > 1 Then stb.Append("dC99* : " & MyParent.SFN(Round(C99(1) - C99(0), 2)) & " ;  dh99 : " & MyParent.SFN(dH) & "°" & vbNewLine)
                        Buffer = MyParent.GetError(dED)
                        stb.Append("CIE 1976 dE99 : " & dE.ToString(CI) & Buffer & vbNewLine)
                    Else
                        If ColorMode > 1 Then stb.Append("dC99 : -  ;  dh99 : - " & vbNewLine)
                        stb.Append("CIE 1976 dE99* : - " & vbNewLine)
                    End If
                End If
                stb.Append(vbNewLine)
            End If
        Catch ex As Exception
            Me.WriteError("clsFarbe_Tools, Function GetDIN99_Report, Dif = " & Dif.ToString(CI), ex)
        End Try
        MyParent.SetFormLanguage()
        Return stb.ToString

    End Function
#End Region
#Region "Density of Colorants"  'Dichte ist üblicherweise nur die Gesamtdichte
    ''' <summary>
    ''' DXYZ and dDXYZ are indexed by channel first (0 to 2 for X, Y and Z) and by sample second,
    ''' the reverse of the other sections. ColorMode only selects the header flag here.
    ''' </summary>
    Private Function GetDensity_Report(ByVal Dif As Integer, ByVal ColorMode As Integer) As String
        Dim Buffer, Titel As String, stb As New System.Text.StringBuilder(1000), DifText As String

        Buffer = String.Empty
        DifText = String.Empty
        Try
            ' The section exists only when DX of sample 0 is above -99. The label shows three
            ' decimals at position ActPos.
            If DXYZ(0)(0) > -99.0 Then      'Grenzwert unbekannt (vorher 1000.0)
                lblErgebnis1.Text = "DX = " & Math.Round(DXYZ(0)(ActPos), 3).ToString(CI) _
                                    & ", DY = " & Math.Round(DXYZ(1)(ActPos), 3).ToString(CI) _
                                    & ", DZ = " & Math.Round(DXYZ(2)(ActPos), 3).ToString(CI)
                ' The title is looked up before SetProtocolLanguage is called, so it uses whatever
                ' language is active when the function is entered.
                Titel = MyParent._lang.GetLangVal("frmFarbe", "KolorimetrischeDichte")
                ' Slot 15 of HeaderIsWritten holds the density header flags per ColorMode.
                If Not HeaderIsWritten(15)(ColorMode) Then
                    MyParent.SetProtocolLanguage()
                    stb.Append(Titel & vbNewLine)
                    HeaderIsWritten(15)(ColorMode) = True
                End If
                MyParent.SetProtocolLanguage()
                If chkDelta.Checked And Not RefIsSelected Then DifText = "(0)"
                Buffer = MyParent.GetError(dDXYZ(0)(0))
                stb.Append("DX" & Kuerzel & DifText & " : " & MyParent.SFN(DXYZ(0)(0)) & " " & Buffer & " ;  ")
                Buffer = MyParent.GetError(dDXYZ(1)(0))
                stb.Append("DY" & Kuerzel & DifText & " : " & MyParent.SFN(DXYZ(1)(0)) & " " & Buffer & " ;  ")
                Buffer = MyParent.GetError(dDXYZ(2)(0))
                stb.Append("DZ" & Kuerzel & DifText & " : " & MyParent.SFN(DXYZ(2)(0)) & " " & Buffer & vbNewLine)

                stb.Append(vbNewLine)

                ' Sample 0 is exported as the "[DX;DY;DZ]" triple only when Dif is below 1.
                If Dif < 1 Then
                    Dim syntax As String = "[" & MyParent.SFN(DXYZ(0)(0))
                    syntax += ";" & MyParent.SFN(DXYZ(1)(0))
                    syntax += ";" & MyParent.SFN(DXYZ(2)(0)) & "]"
                    If Me.ExportRowIsSet = False Then Me.SaveExportDataset(syntax, "Density DXYZ")
                End If

                DifText = "(1)"
                If Dif = 1 And Not RefIsSelected Then

                    Buffer = MyParent.GetError(dDXYZ(0)(1))
                    stb.Append("DX" & Kuerzel & DifText & " : " & MyParent.SFN(DXYZ(0)(1)) & Buffer & " ;  ")
                    Buffer = MyParent.GetError(dDXYZ(1)(1))
                    stb.Append("DY" & Kuerzel & DifText & " : " & MyParent.SFN(DXYZ(1)(1)) & Buffer & " ;  ")
                    Buffer = MyParent.GetError(dDXYZ(2)(1))
                    stb.Append("DZ" & Kuerzel & DifText & " : " & MyParent.SFN(DXYZ(2)(1)) & Buffer & vbNewLine)

                    Dim syntax As String = "[" & MyParent.SFN(DXYZ(0)(1))
                    syntax += ";" & MyParent.SFN(DXYZ(1)(1))
                    syntax += ";" & MyParent.SFN(DXYZ(2)(1)) & "]"
                    If Me.ExportRowIsSet = False Then Me.SaveExportDataset(syntax, "Density DXYZ")

                    Dim dDx, dDY, dDz As Double
                    ' Density differences are sample 0 minus sample 1, the opposite sign of the
                    ' other sections; for example, 1.20 and 1.05 give 0.15.
                    dDx = Round(DXYZ(0)(0) - DXYZ(0)(1), 2)
                    dDY = Round(DXYZ(1)(0) - DXYZ(1)(1), 2)
                    dDz = Round(DXYZ(2)(0) - DXYZ(2)(1), 2)

                    MyParent._Messungen.FehlerStellen = 1
                    stb.Append(vbNewLine)

                    stb.Append("dDX : " & MyParent.SFN(dDx) & " ;  dDY : " & MyParent.SFN(dDY) & " ;  dDZ : " & MyParent.SFN(dDz) & vbNewLine)

                End If
                stb.Append(vbNewLine)
            End If
        Catch ex As Exception
            ' As in the other reports, the error is logged with Dif, and the text built so far is
            ' still returned after the form language is restored.
            Me.WriteError("clsFarbe_Tools, Function GetDensity_Report, Dif = " & Dif.ToString(CI), ex)
        End Try
        MyParent.SetFormLanguage()
        Return stb.ToString

    End Function
#End Region

End Class
