' Reacts to the user's choice of colour-measurement method and to changes of the 2° observer
' option on the colour form, reconfiguring the dependent controls and re-showing any result
' already computed for the current position. Each method branch wraps its changes to other
' controls in the shared Intern flag, so that CheckedChangedHelper, reached through events those
' changes raise, skips its reset work. Each branch writes the result text only after those control
' changes, because handlers fired by them, such as rbt2Grad_CheckedChanged, clear the result
' labels. Result arrays are indexed by ActPos and use -99 or an empty string as "no result"
' markers, which both the display code and CheckedChangedHelper rely on.
Imports System.IO

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region "changed lst*.***"

    ''' <summary>
    ''' Selection indices 0 to 20 each have a branch; any other index only gets the shared resets
    ''' before the Select and the clearing of the second result line. Branches 5, 8 and 16 need a
    ''' definition XML under Data_Path\cielab and fall back to index 0 when it is missing, and
    ''' branch 17 always falls back.
    ''' </summary>
    Private Sub lstFarbmessung_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFarbmessung.SelectedIndexChanged
        ' Only the branches that need a definition file fill this path; for all other methods it
        ' stays empty.
        Dim DinPath As String = String.Empty

        Try
            ' Until IsActivated is True, selection changes configure nothing, so selections made
            ' while the form is being set up are ignored.
            If Not IsActivated Then
                Exit Sub
            End If

            ' The cell-material controls are hidden for every method here, and only the Gardner
            ' branch (case 6) shows them again, so switching away from Gardner always hides them.
            lblKüvettenmaterial.Visible = False
            lstCellMaterial.Visible = False

            ' TestZaehler restarts from 0 on every method change; rbt2Grad_CheckedChanged resets
            ' it the same way.
            TestZaehler = 0

            ' Most branches follow one order: set Intern, adjust the dependent controls, clear
            ' Intern, show the stored result if IsCalculated, set the cell-length hint and call
            ' Check_Zero_Measurement with a method-specific value.
            Select Case lstFarbmessung.SelectedIndex
                Case 0                               'Fremdfarbig
                    ' While Intern is True, CheckedChangedHelper returns at once, so the
                    ' programmatic control changes below do not trigger its reset of the method
                    ' list and stored results.
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    ' Without a chosen reference, the delta display is switched off; if this
                    ' changes the box, chkDelta_CheckedChanged runs and disables lstDE.
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    lstKlettFilter.Visible = False
                    Intern = False
                    ' Values are rounded to one decimal and formatted with CI; an L* of 52.347
                    ' shows as 52.3. L*, a* and b* are indexed first by position and then by cell
                    ' index KuevettenIndex.
                    If IsCalculated = True Then
                        lblErgebnis1.Text = "L* = " & Math.Round(LStern(ActPos)(KuevettenIndex), 1).ToString(CI) & ", a* = " _
                                            & Math.Round(aStern(ActPos)(KuevettenIndex), 1).ToString(CI) & ", b* = " _
                                            & Math.Round(bStern(ActPos)(KuevettenIndex), 1).ToString(CI)
                    Else
                        ' Without a calculated result, both result lines are emptied rather than
                        ' showing stale values.
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    ' The general colour-space methods pass 0 here, while the other branches pass
                    ' 50, 20, Trubgrenze or -10.
                    Check_Zero_Measurement(0)
                    ' Slot 1 of HeaderIsWritten belongs to this method; all three of its flags are
                    ' reset.
                    HeaderIsWritten(1)(0) = False
                    HeaderIsWritten(1)(1) = False
                    HeaderIsWritten(1)(2) = False

                Case 1
                    'CIE-1976(LUV)
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' u* and v* are indexed only by position, unlike L*, which also takes
                        ' KuevettenIndex.
                        lblErgebnis1.Text = "L* = " & Math.Round(LStern(ActPos)(KuevettenIndex), 1).ToString(CI) _
                                                 & ", u* = " & Math.Round(ustern(ActPos), 1).ToString(CI) _
                                                 & ", v* = " & Math.Round(vstern(ActPos), 1).ToString(CI)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(2)(0) = False
                    HeaderIsWritten(2)(1) = False
                    HeaderIsWritten(2)(2) = False

                Case 2
                    'XYZ
                    Intern = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    lstIntegration.SelectedIndex = 0
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' Tristimulus values are shown to two decimals from
                        ' FF(component)(position)(cell). This branch resets no HeaderIsWritten
                        ' flags.
                        lblErgebnis1.Text = "X = " & Math.Round(FF(0)(ActPos)(KuevettenIndex), 2).ToString(CI) _
                                                 & ", Y = " & Math.Round(FF(1)(ActPos)(KuevettenIndex), 2).ToString(CI) _
                                                 & ", Z = " & Math.Round(FF(2)(ActPos)(KuevettenIndex), 2).ToString(CI)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)

                Case 3
                    Intern = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    lstIntegration.SelectedIndex = 0
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' Chromaticity coordinates are shown to four decimals; 0.312736 shows as
                        ' 0.3127. As with XYZ, no header flags are reset.
                        lblErgebnis1.Text = "x = " & Math.Round(Fn(0)(ActPos)(KuevettenIndex), 4).ToString(CI) _
                                                  & ", y = " & Math.Round(Fn(1)(ActPos)(KuevettenIndex), 4).ToString(CI) _
                                                  & ", z = " & Math.Round(Fn(2)(ActPos)(KuevettenIndex), 4).ToString(CI)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)

                Case 4
                    'Hunter
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    ' Illuminant indices above 6 are not kept for Hunter, and the selection falls
                    ' back to index 2.
                    If lstLicht.SelectedIndex > 6 Then
                        lstLicht.SelectedIndex = 2
                    End If
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        lblErgebnis1.Text = "Hunter L = " & Math.Round(HunterL(ActPos), 1).ToString(CI) _
                                            & ", a = " & Math.Round(Huntera(ActPos), 1).ToString(CI) _
                                            & ", b = " & Math.Round(Hunterb(ActPos), 1).ToString(CI)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(3)(0) = False
                    HeaderIsWritten(3)(1) = False
                    HeaderIsWritten(3)(2) = False


                Case 5
                    'Farbzahl
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    ' If hazen.xml is missing, the method reverts to index 0. Setting
                    ' SelectedIndex raises this handler again, which configures case 0 and clears
                    ' Intern. The outer call then exits before clearing lblErgebnis2, which the
                    ' nested call has already done.
                    DinPath = frmUVIS.Data_Path & "\cielab\hazen.xml"
                    If Not File.Exists(DinPath) Then
                        lstFarbmessung.SelectedIndex = 0
                        Intern = False
                        Exit Sub
                    End If

                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    ' If this changes the radio button, rbt2Grad_CheckedChanged runs. Its call to
                    ' CheckedChangedHelper returns early because Intern is set, so this index,
                    ' which is above 4, is not bounced back to 0. That handler still clears both
                    ' result labels, which is why the result is written further down.
                    rbt2Grad.Checked = True
                    lstLicht.SelectedIndex = 2 'D65
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    Intern = False
                    If IsCalculated = True Then
                        ' -99 marks a missing value and shows "***". Values below 5 or above 600
                        ' are flagged with "!" and shown unrounded in parentheses; 3 gives "!
                        ' Pt-Co < 5, (3) mg/l Pt" and 250 gives "Pt-Co = 250 mg/l Pt".
                        If PtCoFarbZahl(ActPos) > -99 Then
                            If PtCoFarbZahl(ActPos) < 5 Then
                                lblErgebnis1.Text = "! Pt-Co < 5, " & "(" & PtCoFarbZahl(ActPos).ToString(CI) & ") mg/l Pt"
                            ElseIf PtCoFarbZahl(ActPos) > 600 Then
                                lblErgebnis1.Text = "! Pt-Co > 600, " & "(" & PtCoFarbZahl(ActPos).ToString(CI) & ") mg/l Pt"
                            Else
                                lblErgebnis1.Text = "Pt-Co = " & PtCoFarbZahl(ActPos).ToString(CI) & " mg/l Pt"
                            End If
                        Else
                            lblErgebnis1.Text = "Pt-Co = *** "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    ' Pt-Co allows only the 50 mm cell, and the same 50 is passed to
                    ' Check_Zero_Measurement.
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 50 mm"
                    Check_Zero_Measurement(50)
                    HeaderIsWritten(4)(0) = False
                    HeaderIsWritten(4)(1) = False
                    HeaderIsWritten(4)(2) = False

                Case 6
                    'Gardner
                    lblKüvettenmaterial.Visible = True
                    lstCellMaterial.Visible = True
                    lstCellMaterial.SelectedIndex = 0
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        If GardnerFarbzahl(ActPos) > -99 Then
                            lblErgebnis1.Text = "Gardner = " & GardnerFarbzahl(ActPos).ToString(CI)
                        Else
                            lblErgebnis1.Text = "Gardner = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 10 mm"
                    ' The 10 mm methods (Gardner, iodine, EBC) pass Trubgrenze here instead of a
                    ' cell length.
                    Check_Zero_Measurement(Trubgrenze)
                    HeaderIsWritten(5)(0) = False
                    HeaderIsWritten(5)(1) = False
                    HeaderIsWritten(5)(2) = False

                Case 7
                    'Saybolt
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' The Saybolt result is a string prepared per position and shown as is;
                        ' this branch resets no header flags.
                        lblErgebnis1.Text = SayboltString(ActPos)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 50 mm"
                    Check_Zero_Measurement(50)

                Case 8
                    'Iod-Farbzahl
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    rbt2Grad.Checked = True
                    lstLicht.SelectedIndex = 2 'D65
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    ' Unlike Pt-Co, this branch applies the D65 and 2° settings before checking
                    ' for iod.xml. A missing file therefore leaves those settings in place when
                    ' the method falls back to index 0.
                    DinPath = frmUVIS.Data_Path & "\cielab\iod.xml"
                    If Not File.Exists(DinPath) Then
                        lstFarbmessung.SelectedIndex = 0
                        Intern = False
                        Exit Sub
                    End If
                    Intern = False
                    If IsCalculated = True Then
                        If IodFarbZahl(ActPos) > -99 Then
                            ' The value is rounded to a whole number with Math.Round's default
                            ' rounding to even, so 12.6 shows as 13 and 12.5 as 12.
                            lblErgebnis1.Text = "I2 DIN 6162-A = " & Math.Round(IodFarbZahl(ActPos), 0).ToString(CI) & " mg/100ml"
                        Else
                            lblErgebnis1.Text = "I2 DIN 6162-A = --- mg/100ml"
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 10 mm"
                    Check_Zero_Measurement(Trubgrenze)
                    HeaderIsWritten(6)(0) = False
                    HeaderIsWritten(6)(1) = False
                    HeaderIsWritten(6)(2) = False

                Case 9
                    'Klett
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    ' Klett is the only method that shows the filter list; every other branch
                    ' hides it.
                    lstKlettFilter.Visible = True
                    Intern = False
                    If IsCalculated = True Then
                        ' Only non-negative values are shown, rounded to whole numbers. Any
                        ' negative value, including the -99 marker, shows dashes.
                        If KlettZahl1(ActPos) >= 0 And KlettZahl1(ActPos) <> -99 Then
                            lblErgebnis1.Text = "Klett = " & Math.Round(KlettZahl1(ActPos), 0).ToString(CI)
                        Else
                            lblErgebnis1.Text = "Klett = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    ' Klett and ASTM take the cell caption from the frmFarbe "ICUMSACell" key
                    ' instead of frmScandaten "Label2".
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") & ": 50 mm"
                    Check_Zero_Measurement(50)

                Case 10
                    'ASTM
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' ASTMWert is shown with no check for the -99 marker, followed by the text
                        ' in ASTMString.
                        lblErgebnis1.Text = ASTMWert(ActPos).ToString(CI) & " " & ASTMString(ActPos)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmFarbe", "ICUMSACell") & ": 20 mm"
                    Check_Zero_Measurement(20)

                Case 11
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    ' txtICUMSA is reused as a pH input for this method and prefilled with 7.6.
                    txtICUMSA.Visible = True
                    lstKlettFilter.Visible = False
                    txtICUMSA.Text = "7.6"
                    lblICUMSA.Visible = True
                    lblICUMSA.Text = "pH"
                    Intern = False
                    If IsCalculated = True Then
                        ' Above 600 only the capped text appears. Otherwise ADMIZahl is shown,
                        ' followed by fADMIZahl in parentheses.
                        If ADMIZahl(ActPos) > 600 Then
                            lblErgebnis1.Text = " > 600 ADMI color units"
                        Else
                            lblErgebnis1.Text = ADMIZahl(ActPos).ToString(CI) & " (" & fADMIZahl(ActPos).ToString(CI) & ") ADMI color units"
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 50 mm"
                    Check_Zero_Measurement(50)
                    HeaderIsWritten(7)(0) = False
                    HeaderIsWritten(7)(1) = False
                    HeaderIsWritten(7)(2) = False

                Case 12
                    'Brauerei EBC
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    ' For EBC, txtICUMSA takes a value whose caption comes from the language file,
                    ' with 1 as the default.
                    lblICUMSA.Text = MyParent._lang.GetLangVal("frmFarbe", "lblICUMSA Bier")
                    txtICUMSA.Visible = True
                    lblICUMSA.Visible = True
                    lstKlettFilter.Visible = False
                    txtICUMSA.Text = "1"
                    Intern = False
                    If IsCalculated = True Then
                        ' The -99 marker on EBC alone decides whether both EBC and ASBC are shown.
                        If EBC(ActPos) > -99 Then
                            lblErgebnis1.Text = "EBC = " & Math.Round(EBC(ActPos), 1).ToString(CI) & ", ASBC = " & Math.Round(ASBC(ActPos), 1).ToString(CI)
                        Else
                            lblErgebnis1.Text = "EBC = --- , ASBC = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 10 mm"
                    Check_Zero_Measurement(Trubgrenze)
                    HeaderIsWritten(8)(0) = False
                    HeaderIsWritten(8)(1) = False
                    HeaderIsWritten(8)(2) = False

                Case 13
                    'Zuckerindustrie - ICUMSA-Wert oder Score
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstKlettFilter.Visible = False
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    ' BrixColor 0 selects a concentration input in g/ml; any other value selects a
                    ' mass input in g% with a default of 50.
                    If MyParent._Color_Settings.BrixColor = 0 Then
                        lblICUMSA.Text = "c [g/ml]"
                        ' The default is written with a decimal comma when MNCultureString
                        ' contains "de" anywhere, compared ordinally, so cultures such as de-DE or
                        ' de-AT get "0,614805".
                        If MyParent._Software.MNCultureString.IndexOf("de", StringComparison.Ordinal) > -1 Then
                            txtICUMSA.Text = "0,614805"
                        Else
                            txtICUMSA.Text = "0.614805"
                        End If
                    Else
                        lblICUMSA.Text = "m [g%]"
                        txtICUMSA.Text = "50"
                    End If

                    txtICUMSA.Visible = True
                    lblICUMSA.Visible = True
                    Intern = False
                    If IsCalculated = True Then
                        If ICUMSA(ActPos) > -99 Then
                            lblErgebnis1.Text = "Score = " & ICUMSA(ActPos).ToString(CI)
                        Else
                            lblErgebnis1.Text = "Score = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If

                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 10, 20, 50 mm"
                    ' This is the only branch that passes a negative value to
                    ' Check_Zero_Measurement.
                    Check_Zero_Measurement(-10)
                    HeaderIsWritten(9)(0) = False
                    HeaderIsWritten(9)(1) = False
                    HeaderIsWritten(9)(2) = False

                Case 14
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' -99 marks a missing yellowness value and shows dashes.
                        If YI(ActPos) > -99 Then
                            lblErgebnis1.Text = "YI = " & YI(ActPos).ToString(CI)
                        Else
                            lblErgebnis1.Text = "YI = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If

                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(Trubgrenze)(0) = False
                    HeaderIsWritten(Trubgrenze)(1) = False
                    HeaderIsWritten(Trubgrenze)(2) = False

                Case 15
                    'Hess-Ivey
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    lstLicht.SelectedIndex = 2 'D65
                    rbt2Grad.Checked = True
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        If HI(ActPos) > -99 Then
                            lblErgebnis1.Text = "HI = " & HI(ActPos).ToString(CI)
                        Else
                            lblErgebnis1.Text = "HI = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(11)(0) = False
                    HeaderIsWritten(11)(1) = False
                    HeaderIsWritten(11)(2) = False

                ' Ph. Eur. checks for pheur.xml before touching any control, so a missing file
                ' leaves everything else unchanged. The Intern flag wraps only the fallback to
                ' index 0.
                Case 16
                    'Ph. Eur.
                    DinPath = frmUVIS.Data_Path & "\cielab\pheur.xml"
                    If Not File.Exists(DinPath) Then
                        Intern = True
                        lstFarbmessung.SelectedIndex = 0
                        Intern = False
                        Exit Sub
                    End If

                    Intern = True
                    lstIntegration.SelectedIndex = 0

                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    lstKlettFilter.Visible = False
                    rbt2Grad.Checked = True
                    lstLicht.SelectedIndex = 2 'D65
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    Intern = False
                    If IsCalculated = True Then
                        ' An empty PhEurString means no result; CheckedChangedHelper resets it to
                        ' that state.
                        If PhEurString(ActPos) <> String.Empty Then
                            lblErgebnis1.Text = "Ph. Eur. = " & PhEurString(ActPos)
                        Else
                            lblErgebnis1.Text = "Ph. Eur. = --- "
                        End If
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 50 mm"
                    Check_Zero_Measurement(50)
                    HeaderIsWritten(12)(0) = False
                    HeaderIsWritten(12)(1) = False
                    HeaderIsWritten(12)(2) = False

                Case 17
                    'User-Program
                    Intern = True
                    ' Case 17 always reverts to index 0. The nested event then configures case 0
                    ' in full.
                    lstFarbmessung.SelectedIndex = 0
                    Intern = False

                Case 18
                    'DIN99
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' DIN99 coordinates are rounded to one decimal and indexed by position
                        ' only.
                        lblErgebnis1.Text = "DIN99 L = " & Math.Round(L99(ActPos), 1).ToString(CI) _
                                            & ", a = " & Math.Round(a99(ActPos), 1).ToString(CI) _
                                            & ", b = " & Math.Round(b99(ActPos), 1).ToString(CI)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(14)(0) = False
                    HeaderIsWritten(14)(1) = False
                    HeaderIsWritten(14)(2) = False

                Case 19
                    'DX, DY, DZ
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    txtICUMSA.Visible = False
                    lblICUMSA.Visible = False
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    lstKlettFilter.Visible = False
                    Intern = False
                    If IsCalculated = True Then
                        ' The differences are shown to three decimals; 0.12345 shows as 0.123.
                        lblErgebnis1.Text = "DX = " & Math.Round(DXYZ(0)(ActPos), 3).ToString(CI) _
                                            & ", DY = " & Math.Round(DXYZ(1)(ActPos), 3).ToString(CI) _
                                            & ", DZ = " & Math.Round(DXYZ(2)(ActPos), 3).ToString(CI)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(15)(0) = False
                    HeaderIsWritten(15)(1) = False
                    HeaderIsWritten(15)(2) = False

                Case 20
                    'Faerbung
                    Intern = True
                    lstIntegration.SelectedIndex = 0
                    ' For this method, txtICUMSA takes temperature and pH together, as its "°C;pH"
                    ' caption shows.
                    txtICUMSA.Visible = True
                    lblICUMSA.Visible = True
                    lblICUMSA.Text = "°C;pH"
                    lstKlettFilter.Visible = False
                    rbt2Grad.Checked = True
                    lstLicht.SelectedIndex = 2 'D65
                    If RefIsSelected = False Then
                        chkDelta.Checked = False
                    End If
                    Intern = False
                    If IsCalculated = True Then
                        ' The result is a prepared string per position, shown unchanged.
                        lblErgebnis1.Text = strFaerbung(ActPos)
                    Else
                        lblErgebnis1.Text = String.Empty
                        lblErgebnis2.Text = String.Empty
                    End If
                    lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ": 2, 10, 14, 20, 40, 50 mm"
                    Check_Zero_Measurement(0)
                    HeaderIsWritten(17)(0) = False
                    HeaderIsWritten(17)(1) = False
                    HeaderIsWritten(17)(2) = False

            End Select

            ' This runs after every branch that does not exit early, so the second result line
            ' always ends up empty after a method change.
            lblErgebnis2.Text = String.Empty

        Catch ex As Exception
            ' Exceptions are logged with the method name and swallowed. The form keeps whatever
            ' the branch had changed before the failure, including the Intern flag.
            WriteError("Sub lstFarbmessung_SelectedIndexChanged", ex)
        End Try
    End Sub

#End Region


#Region "changed chk*.***"

    ''' <summary>
    ''' This also runs when lstFarbmessung or rbt2Grad_CheckedChanged unchecks the box from code, so
    ''' those changes disable lstDE or clear the reference selection as well.
    ''' </summary>
    Private Sub chkDelta_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDelta.CheckedChanged

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            ' Without a selected reference, the checkbox alone enables or disables lstDE, and
            ' checking it also clears the shown reference name. With a reference selected, only
            ' unchecking acts: it clears the lstRef selection.
            If Not RefIsSelected Then
                If chkDelta.Checked = True Then
                    lblSelRef.Text = String.Empty
                    lstDE.Enabled = True
                Else
                    lstDE.Enabled = False
                End If
                ' RefIsSelected is already False in this branch; the assignment keeps it that way.
                RefIsSelected = False
            Else
                If Not chkDelta.Checked Then
                    lstRef.SelectedIndex = -1
                End If
            End If
        Catch ex As Exception
            WriteError("Sub chkDelta_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared reset for option changes. It does nothing while Intern is True, which is how the
    ''' method branches above keep their own control changes from triggering it. The only caller
    ''' here passes False.
    ''' </summary>
    Private Sub CheckedChangedHelper(ByVal MeasureNewZero As Boolean)

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            If Not Intern Then
                ' A True argument forces chkNeu1 on and locks it, so the user cannot skip a new
                ' zero measurement.
                If MeasureNewZero = True Then
                    chkNeu1.Checked = True
                    chkNeu1.Enabled = False
                End If

                ' The Items.Count guard leaves an empty list untouched. Methods above index 4
                ' revert to 0 and indices 0 to 4 are kept. For example, Saybolt at 7 becomes 0,
                ' which raises lstFarbmessung_SelectedIndexChanged and configures case 0.
                If lstFarbmessung.Items.Count > 0 Then
                    If lstFarbmessung.SelectedIndex > 4 Then
                        lstFarbmessung.SelectedIndex = 0
                    End If
                End If

                ' Stored results for positions 0 and 1 are set to the markers the display code
                ' treats as missing: -99 for numbers and empty for strings. For example, Gardner
                ' then shows "---". USPString is reset too, though nothing in this code displays
                ' it.
                ASTMString(0) = String.Empty
                ASTMString(1) = String.Empty
                ASTMWert(0) = -99
                ASTMWert(1) = -99
                USPString(0) = String.Empty
                USPString(1) = String.Empty
                PhEurString(0) = String.Empty
                PhEurString(1) = String.Empty
                SayboltString(0) = String.Empty
                SayboltString(1) = String.Empty
                GardnerFarbzahl(0) = -99
                GardnerFarbzahl(1) = -99
            End If

        Catch ex As Exception
            WriteError("Sub CheckedChangedHelper, MeasureNewZero = " & MeasureNewZero.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged is raised on both checking and unchecking, so this runs when switching to or
    ''' away from the 2° option. Only the CheckedChangedHelper part respects Intern. A programmatic
    ''' check from a method branch still clears the result labels and unchecks chkDelta here.
    ''' </summary>
    Private Sub rbt2Grad_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbt2Grad.CheckedChanged
        If Not IsActivated Then
            Exit Sub
        End If

        CheckedChangedHelper(False)
        lblErgebnis1.Text = String.Empty
        lblErgebnis2.Text = String.Empty

        ' Slot 0 of HeaderIsWritten belongs to observer changes, while each method branch resets
        ' its own slot.
        HeaderIsWritten(0)(0) = False
        HeaderIsWritten(0)(1) = False
        HeaderIsWritten(0)(2) = False
        ' Unlike the method branches, this unchecks delta even when a reference is selected. In
        ' that case chkDelta_CheckedChanged clears the lstRef selection.
        chkDelta.Checked = False
        ' TestZaehler restarts from 0, as on a method change.
        TestZaehler = 0
    End Sub

#End Region

End Class
