' Prints one protocol page per measurement entry and handles this form's control events for method
' selection, cuvette choice, turbidity units and list runs. PrintDocument1_PrintPage renders
' Messung(Seite) and advances Seite until it reaches Counter - 1, so Seite must point at the first
' entry to print before printing starts, because the code here only increments it. Printing
' switches MyParent to the protocol language for each page and restores the form language
' afterwards. The chosen cuvette is kept only as label colour: SetGrey greys all five labels, a
' double-click turns one green, and GetCuvetteFromLabel reads that colour back. CreateExTable
' rebuilds ExTable with column names taken from the language lookups.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Friend Class frmStandard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page and renders the entry Messung(Seite). A vertical cursor,
    ''' TextPosY, moves down by multiples of line heights measured from the string "TEST" in each
    ''' font. Labels are drawn at X 60 (left column) and X 400 (right column). Each value is drawn
    ''' at its label's X plus MaxWidth, so all values line up in one column whatever the label
    ''' length.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim PosA() As Double = Nothing
        Dim Text As String
        Dim TextPosX As Double
        Dim TextPosY As Double
        Dim TextPosY2 As Double = 0
        Dim TextPosY3 As Double = 0
        Dim TextPosY_Zwischen As Double = 0
        Dim MaxWidth As Double

        TextPosX = 0
        TextPosY = 0
        Text = String.Empty
        MaxWidth = 0

        Try

            PrintDocument1.DocumentName = MyParent._lang.GetLangVal("frmStandard", "Protokoll")

            PrintDocument1.DefaultPageSettings.Margins.Top = 0
            PrintDocument1.DefaultPageSettings.Margins.Left = 0
            PrintDocument1.DefaultPageSettings.Margins.Right = 725
            PrintDocument1.DefaultPageSettings.Landscape = False 'Hochformat
            PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = False 'Hochformat

            ' Switches MyParent to the protocol language before any GetLangVal lookup below.
            ' Exceptions are caught and logged, not rethrown, so the SetFormLanguage call after
            ' the Try still runs and restores the form language even when the page fails.
            Call MyParent.SetProtocolLanguage()

            Using B As New System.Drawing.SolidBrush(Color.Black)

                Using font As New Font("Arial", 9, FontStyle.Regular)
                    'Die Messgröße festlegen
                    Dim SF As New SizeF
                    ' TextPosY_Zwischen is the height of one 9 pt line. It is used only as the gap
                    ' below the bold title: three of these lines.
                    SF = e.Graphics.MeasureString("TEST", font)
                    TextPosY_Zwischen = SF.Height
                End Using

                ' The two PreparePrintA overloads differ only in whether the form caption
                ' (Me.Text) is passed, depending on UseGUID. In both cases the first two elements
                ' of the returned array become the start X and Y for the body.
                If MyParent._Printer.UseGUID Then
                    PosA = MyParent.PreparePrintA(PrintDocument1, e, Me.Text, String.Empty, 1, 1, txtBezeichnung.Text, True)
                Else
                    PosA = MyParent.PreparePrintA(PrintDocument1, e, String.Empty, 1, 1, txtBezeichnung.Text, True)
                End If

                ' CSng narrows the values to Single before they are stored in the Double
                ' positions, so any precision beyond Single is dropped.
                TextPosX = CSng(PosA(0))
                TextPosY = CSng(PosA(1))

                Using font As New Font("Arial", 12, FontStyle.Bold)
                    Text = MyParent._lang.GetLangVal("frmStandard", "Protokoll")
                    e.Graphics.DrawString(Text, font, B, TextPosX, TextPosY)
                    TextPosY += 3 * TextPosY_Zwischen
                End Using

                Using font12 As New Font("Arial", 12, FontStyle.Regular)
                    'Die Messgröße festlegen
                    Dim SF As New SizeF
                    ' TextPosY2 is the 12 pt line height and TextPosY3 the 10 pt line height. Each
                    ' row advances the cursor by a multiple of the height that matches the font
                    ' used for that row.
                    SF = e.Graphics.MeasureString("TEST", font12)
                    TextPosY2 = SF.Height

                    ' MaxWidth is the width of a fixed 22-character sample in 12 pt, used as the
                    ' label-to-value offset for every row. A translated label wider than this runs
                    ' into its value.
                    SF = e.Graphics.MeasureString("MessprotokollMessproto", font12)
                    MaxWidth = SF.Width

                    Using font10 As New Font("Arial", 10, FontStyle.Regular)
                        'Die Messgröße festlegen
                        SF = e.Graphics.MeasureString("TEST", font10)
                        TextPosY3 = SF.Height

                        ' Every two-column row follows the same pattern: left label at 60, its
                        ' value at 60 + MaxWidth, right label at 400, its value at 400 + MaxWidth.
                        ' All four strings share the same TextPosY.
                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("General", "Datum") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = MyParent.Get_Date_String
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)


                        TextPosX = 400
                        Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400 + MaxWidth
                        ' TimeString is read at render time, so each page shows the time it was
                        ' printed, not a stored measurement time.
                        Text = TimeString
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)


                        TextPosY += 1.5 * TextPosY3

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("General", "Anwender") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = MyParent._MN_User.User_Name
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400
                        Text = MyParent._lang.GetLangVal("General", "Computer") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400 + MaxWidth
                        Text = MyParent._MN_User.Computer_Name
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosY += 1.5 * TextPosY3

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = MyParent._Geraet.Seriennummer
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400
                        Text = MyParent._lang.GetLangVal("General", "Bandbreite") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400 + MaxWidth
                        ' The bandwidth value is this fixed literal and is not read from
                        ' MyParent._Geraet.
                        Text = " 4 nm"
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosY += 1.5 * TextPosY3

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("Photometer", "Ort") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = Messung(Seite).Ort
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400
                        Text = MyParent._lang.GetLangVal("frmBioanalytik", "lblID")
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 400 + MaxWidth
                        Text = Messung(Seite).Nummer
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        ' A 2.5-line gap separates the header block (date, user, device, location)
                        ' from the sample's own data.
                        TextPosY += 2.5 * TextPosY3

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("General", "Probe") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = Messung(Seite).Bezeichnung
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosY += 1.5 * TextPosY3

                        TextPosX = 60
                        ' Wavelength is printed in font12, so the cursor then advances by the 12
                        ' pt height (TextPosY2) instead of the 10 pt one.
                        Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : "
                        e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = Messung(Seite).Wellenlänge & " nm"
                        e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                        TextPosY += 1.5 * TextPosY2

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("frmScandaten", "chkLuft") & " : "
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        ' The stored Luft flag is printed as the localized Yes or No text instead
                        ' of True or False.
                        If Messung(Seite).Luft = True Then
                            Text = MyParent._lang.GetLangVal("General", "Yes")
                        Else
                            Text = MyParent._lang.GetLangVal("General", "No")
                        End If
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosY += 3 * TextPosY3

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("General", "Extinktion") & " : "
                        e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        ' ERes, TRes and SAKRes are drawn exactly as stored; no rounding or
                        ' formatting is applied here.
                        Text = Messung(Seite).ERes
                        e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                        TextPosY += 2 * TextPosY2

                        TextPosX = 60
                        Text = MyParent._lang.GetLangVal("frmStandard", "Transmission")
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosX = 60 + MaxWidth
                        Text = Messung(Seite).TRes
                        e.Graphics.DrawString(Text, font10, B, TextPosX, TextPosY)

                        TextPosY += 2 * TextPosY3

                    End Using

                    ' font10 has been disposed at this point, so the remaining rows use font12.
                    ' TextPosY3 stays usable because it is a plain number measured earlier.
                    TextPosX = 60
                    Text = MyParent._lang.GetLangVal("frmStandard", "SAK") & " : "
                    e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                    TextPosX = 60 + MaxWidth
                    Text = Messung(Seite).SAKRes
                    e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                    TextPosY += 3 * TextPosY2

                    TextPosX = 60
                    Text = MyParent._lang.GetLangVal("Photometer", "Verdünnung") & " (1+X): "
                    e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                    TextPosX = 60 + MaxWidth
                    ' The dilution is formatted with CI, the same object assigned to
                    ' ExTable.Locale in CreateExTable.
                    Text = Messung(Seite).Verdünnung.ToString(CI)
                    e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                    TextPosY += 3 * TextPosY2

                    TextPosX = 60
                    ' The polynomial line and the result line are printed only when IsFactor
                    ' returns True; otherwise the signature follows the dilution row. Each nonzero
                    ' coefficient from F4 down to F1 is appended, followed by an operator taken
                    ' from the sign of the next lower coefficient: "-" if it is negative,
                    ' otherwise "+". Zero coefficients are skipped, but their sign still chooses
                    ' the operator before them. Example: F2 "3", F1 "1.5", F0 "4" yields "F(X) =
                    ' 3 x X^2 + 1.5 x X + 4".
                    If IsFactor() = True Then
                        Text = "F(X) = "
                        ' Val parses the coefficient strings only to test their sign and whether
                        ' they are zero; the text that gets printed is always the original string.
                        If Val(Messung(Seite).F4) <> 0 Then
                            If Val(Messung(Seite).F3) < 0 Then
                                Text = Text & " " & Messung(Seite).F4 & " x X^4 -"
                            Else
                                Text = Text & " " & Messung(Seite).F4 & " x X^4 +"
                            End If

                        End If
                        If Val(Messung(Seite).F3) <> 0 Then
                            If Val(Messung(Seite).F2) < 0 Then
                                Text = Text & " " & Messung(Seite).F3 & " x X^3 -"
                            Else
                                Text = Text & " " & Messung(Seite).F3 & " x X^3 +"
                            End If

                        End If
                        If Val(Messung(Seite).F2) <> 0 Then
                            If Val(Messung(Seite).F1) < 0 Then
                                Text = Text & " " & Messung(Seite).F2 & " x X^2 -"
                            Else
                                Text = Text & " " & Messung(Seite).F2 & " x X^2 +"
                            End If

                        End If
                        If Val(Messung(Seite).F1) <> 0 Then
                            If Val(Messung(Seite).F0) < 0 Then
                                Text = Text & " " & Messung(Seite).F1 & " x X -"
                            Else
                                Text = Text & " " & Messung(Seite).F1 & " x X +"
                            End If

                        End If
                        If Val(Messung(Seite).F0) <> 0 Then
                            If Val(Messung(Seite).F0) < 0 AndAlso Text.EndsWith("-") Then
                                ' Only F0 has its first character dropped when negative and the
                                ' minus was already printed as the operator after the F1 term.
                                ' Example: F1 "2.5", F0 "-0.3" prints " 2.5 x X - 0.3"; with F1
                                ' 0 it prints " + -0.3", as negative F4 to F1 strings are printed
                                ' unchanged.
                                Text = Text & " " & Messung(Seite).F0.Substring(1)
                            Else
                                Text = Text & " " & Messung(Seite).F0
                            End If

                        End If

                        SF = e.Graphics.MeasureString(Text, font12)
                        MaxWidth = SF.Width + 5
                        e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                        ' After the polynomial row the cursor advances by 1.5 lines of 10 pt, even
                        ' though the row is drawn in 12 pt.
                        TextPosY += 1.5 * TextPosY3

                        TextPosX = 60
                        ' The result line joins the localized label and the stored Result string
                        ' into one DrawString call.
                        Text = MyParent._lang.GetLangVal("XML_Photometer", "Wert") & " : " & Messung(Seite).Result
                        e.Graphics.DrawString(Text, font12, B, TextPosX, TextPosY)

                        TextPosY += 2 * TextPosY2

                    End If

                End Using

                ' The signature underline sits at a fixed X of 496.2, 1.5 lines of 12 pt below the
                ' last row printed. The localized signature caption goes one 12 pt line beneath
                ' it.
                Using font As New Font("Arial", 10, FontStyle.Bold)
                    TextPosY += 1.5 * TextPosY2

                    TextPosX = 496.2
                    e.Graphics.DrawString("________________", font, B, TextPosX, TextPosY)
                    TextPosY += TextPosY2
                    e.Graphics.DrawString(MyParent._lang.GetLangVal("PR", "Signature"), font, B, TextPosX, TextPosY)

                End Using

            End Using

            ' Moves to the next entry for the next PrintPage call. Example: with Counter 3, pages
            ' print for Seite 0, 1 and 2; on the third call 2 < 2 is false, so HasMorePages is
            ' False. If an exception skips this block, HasMorePages keeps its default False and
            ' printing stops after that page.
            If Seite < Counter - 1 Then
                Seite += 1
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

        Catch ex As Exception
            ' The exception is only logged, so the print job ends quietly and the user sees no
            ' error.
            WriteError("Sub PrintDocument1_PrintPage", ex)
        Finally

            TextPosY2 = Nothing
            TextPosY3 = Nothing
            TextPosY_Zwischen = Nothing
            TextPosX = Nothing
            TextPosY = Nothing
            Text = String.Empty
            Text = Nothing
            MaxWidth = Nothing
            PosA = Nothing
            PosA = Nothing

        End Try

        ' Restores the form language after every page, whether that page succeeded or failed.
        Call MyParent.SetFormLanguage()

    End Sub

    ''' <summary>
    ''' Events raised while IsActivated is false are ignored, for example while the form is being
    ''' filled. Unchecking chkLuft forces chkNeuNull to be checked and locked; when the form is
    ''' activated, that change clears NullIstGemessen through chkNeuNull_CheckedChanged. Checking
    ''' chkLuft again does not unlock chkNeuNull here.
    ''' </summary>
    Private Sub chkLuft_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLuft.CheckedChanged

        If Not IsActivated Then Exit Sub

        If chkLuft.Checked = False Then
            chkNeuNull.Checked = True
            chkNeuNull.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Loads the selected saved method into the controls. The list position is used directly as a
    ''' row index into dt2, so lstMethoden items and dt2 rows must be in the same order. An index
    ''' past the last row beeps and exits without changing anything.
    ''' </summary>
    Private Sub lstMethoden_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMethoden.SelectedIndexChanged

        Try

            If Not IsActivated Then Exit Sub

            If lstMethoden.SelectedIndex > -1 Then
                MyParent.SetControlWindow(lstMethoden)
            End If

            If lstMethoden.Items.Count > 0 Then

                If lstMethoden.SelectedIndex > dt2.Rows.Count - 1 Then
                    Beep()
                    Exit Sub
                End If

                dr1 = dt2.Rows(lstMethoden.SelectedIndex)

                ' Get_Left_Method fills LeftMethod from the row; every assignment below reads from
                ' LeftMethod, not from dr1.
                Call Get_Left_Method(dr1)

                lstWellenlänge.Text = LeftMethod.Wavelength1

                lstEinheit.Text = LeftMethod.Unit

                ' Decimal commas are replaced by periods, so "0,25" becomes "0.25" in the text
                ' box. txtFaktor and txtAbschnitt receive the same F1 and F0 values as txtF1 and
                ' txtF0. Setting txtF4 fires txtF4_TextChanged, which recalculates when Extinktion
                ' > 0.
                txtFaktor.Text = LeftMethod.F1.Replace(",", ".")

                txtAbschnitt.Text = LeftMethod.F0.Replace(",", ".")

                txtF4.Text = LeftMethod.F4.Replace(",", ".")

                txtF3.Text = LeftMethod.F3.Replace(",", ".")

                txtF2.Text = LeftMethod.F2.Replace(",", ".")

                txtF1.Text = LeftMethod.F1.Replace(",", ".")

                txtF0.Text = LeftMethod.F0.Replace(",", ".")

                txtDezimalen.Text = LeftMethod.Decimals

                lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & LeftMethod.Cuvette & " mm"

                ' The first block compares the cuvette as text; the second then overwrites Checked
                ' using its numeric value. Example: "00" first enables and unchecks the box, then
                ' Val gives 0 and the box ends up checked but still enabled. Each change to
                ' Checked runs chkKüvettenkennung_CheckedChanged when the form is activated.
                If LeftMethod.Cuvette = "0" Then
                    chkKüvettenkennung.Enabled = False
                    chkKüvettenkennung.Checked = True
                Else
                    chkKüvettenkennung.Enabled = True
                    chkKüvettenkennung.Checked = False
                End If

                If Val(LeftMethod.Cuvette) = 0 Then
                    chkKüvettenkennung.Checked = True
                Else
                    chkKüvettenkennung.Checked = False
                End If

                ' Only the exact text "1" counts as a turbidity method.
                If LeftMethod.MeasureTurbidity = "1" Then
                    chkNTU.Checked = True
                Else
                    chkNTU.Checked = False
                End If

                ' The turbidity checkbox is locked to the method's setting;
                ' lstMethoden_TextChanged unlocks it when the method text is cleared.
                chkNTU.Enabled = False

                ' Marks the current settings as coming from a saved method;
                ' lstMethoden_TextChanged resets this flag when the text becomes empty.
                IsSavedMethod = True

            End If

            ' With no selection, cuvette identification goes back to enabled and unchecked.
            If lstMethoden.SelectedIndex = -1 Then
                chkKüvettenkennung.Enabled = True
                chkKüvettenkennung.Checked = False
            End If

        Catch ex As Exception
            WriteError("Sub lstMethoden_SelectedIndexChanged", ex)
        End Try

    End Sub

    Private Sub lstWellenlänge_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstWellenlänge.SelectedIndexChanged

        If Not IsActivated Then Exit Sub

        If lstWellenlänge.Text.Length > 0 Then
            MyParent.SetControlWindow(lstWellenlänge)
        End If

    End Sub

    ''' <summary>
    ''' Recalculation runs only once an extinction value greater than 0 exists.
    ''' </summary>
    Private Sub txtF4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtF4.TextChanged

        If Extinktion > 0 Then
            Call Berechnen()
        End If

    End Sub

    ''' <summary>
    ''' Clearing the method text turns the form back into free entry: the turbidity checkbox is
    ''' unlocked and the saved-method flag is cleared.
    ''' </summary>
    Private Sub lstMethoden_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMethoden.TextChanged

        If lstMethoden.Text = String.Empty Then
            chkNTU.Enabled = True
            IsSavedMethod = False
        End If

    End Sub

    ''' <summary>
    ''' Pressing Enter in this box, txtOrt or txtNummer acts like clicking OK, with the text box
    ''' passed as sender.
    ''' </summary>
    Private Sub txtBezeichnung_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBezeichnung.KeyUp

        If e.KeyCode = Keys.Enter Then
            cmdOK_Click(sender, New System.EventArgs())
        End If

    End Sub

    Private Sub txtOrt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOrt.KeyUp

        If e.KeyCode = Keys.Enter Then
            cmdOK_Click(sender, New System.EventArgs())
        End If

    End Sub

    Private Sub txtNummer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNummer.KeyUp

        If e.KeyCode = Keys.Enter Then
            cmdOK_Click(sender, New System.EventArgs())
        End If

    End Sub

    Private Sub txtBezeichnung_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBezeichnung.TextChanged

        ' These three sample fields notify MyParent only when _Software.IsSave is set;
        ' txtDezimalen always notifies.
        If MyParent._Software.IsSave Then
            Text_Changed(Me.txtBezeichnung)
        End If

    End Sub

    Private Sub txtOrt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOrt.TextChanged

        If MyParent._Software.IsSave Then
            Text_Changed(Me.txtOrt)
        End If

    End Sub

    Private Sub txtNummer_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNummer.TextChanged

        If MyParent._Software.IsSave Then
            Text_Changed(Me.txtNummer)
        End If

    End Sub

    Private Sub txtDezimalen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDezimalen.TextChanged

        Call Text_Changed(txtDezimalen)

    End Sub

    ''' <summary>
    ''' Passes the text box to MyParent.SetControlWindow only when it contains text. If that call
    ''' fails, the error is logged together with the control's name.
    ''' </summary>
    Private Sub Text_Changed(ByRef C As System.Windows.Forms.TextBox)

        Try

            If C.Text.Length > 0 Then
                Call MyParent.SetControlWindow(C)
            End If

        Catch ex As Exception
            WriteError("Sub Text_Changed, TextBox = " & C.Name, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checking the box clears NullIstGemessen, so a new zero measurement is required. The box is
    ''' then locked in the checked state; nothing in these handlers unlocks it again.
    ''' </summary>
    Private Sub chkNeuNull_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkNeuNull.CheckedChanged

        If Not IsActivated Then Exit Sub

        If chkNeuNull.Checked = True Then
            NullIstGemessen = False
            chkNeuNull.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' RunList and cmdStop.Enabled follow the checkbox. A list run can only start when ListTable
    ''' has at least one row.
    ''' </summary>
    Private Sub chkUseList_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseList.CheckedChanged

        If Not IsActivated Then Exit Sub

        If chkUseList.Checked = True Then
            If ListTable.Rows.Count < 1 Then
                cmdStop.Enabled = False
                ' Setting Checked to False here raises this handler again; that nested call takes
                ' the Else branch and writes the same values, then the hand sound plays.
                chkUseList.Checked = False
                RunList = False
                System.Media.SystemSounds.Hand.Play()
            Else
                RunList = True
                cmdStop.Enabled = True
            End If

        Else
            cmdStop.Enabled = False
            RunList = False

        End If

    End Sub

    ''' <summary>
    ''' Checking the box clears FirstCuvette and greys every cuvette label, so a new label must be
    ''' double-clicked. The checkbox is shown red and bold while active; a new Font object is
    ''' created on every change.
    ''' </summary>
    Private Sub chkKüvettenkennung_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkKüvettenkennung.CheckedChanged

        If Not IsActivated Then Exit Sub

        If chkKüvettenkennung.Checked = True Then
            FirstCuvette = String.Empty
            Call SetGrey()
            chkKüvettenkennung.ForeColor = Color.Red
            chkKüvettenkennung.Font = New Font("Arial", 9.75, FontStyle.Bold)

        Else
            chkKüvettenkennung.ForeColor = Color.Black
            chkKüvettenkennung.Font = New Font("Arial", 9.75, FontStyle.Regular)

        End If

    End Sub

    ''' <summary>
    ''' The handler also runs when the button is unchecked but only acts when it is checked. It sets
    ''' the unit to NTU with 0 decimals. When NTU equals -999 the fixed over-range text is shown
    ''' instead of the number.
    ''' </summary>
    Private Sub rdbNTU_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbNTU.CheckedChanged

        Try

            If Not IsActivated Then Exit Sub

            If rdbNTU.Checked = True Then
                lstEinheit.Text = "NTU"
                txtDezimalen.Text = "0"

                If NTU = -999 Then
                    lblResult2.Text = "> 700 NTU (860 nm/<90°)"
                Else
                    lblResult2.Text = NTU.ToString(CI) & " " & "NTU (860 nm/<90°)"
                End If

            End If

        Catch ex As Exception
            WriteError("Sub rdbNTU_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as rdbNTU_CheckedChanged, using EBC, its own -999 check and its own fixed text.
    ''' </summary>
    Private Sub rdbEBC_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbEBC.CheckedChanged

        Try

            If Not IsActivated Then Exit Sub

            If rdbEBC.Checked = True Then
                lstEinheit.Text = "EBC"
                txtDezimalen.Text = "0"
                If EBC = -999 Then
                    lblResult2.Text = "> 180 EBC (860 nm/<90°)"
                Else
                    lblResult2.Text = EBC.ToString(CI) & " " & "EBC (860 nm/<90°)"
                End If

            End If

        Catch ex As Exception
            WriteError("Sub rdbEBC_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' A double-click selects this cuvette only while chkKüvettenkennung is checked. SetGrey runs
    ''' first so at most one label is green, and that green colour is what GetCuvetteFromLabel later
    ''' reads back.
    ''' </summary>
    Private Sub lblCal10_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCal10.DoubleClick

        If chkKüvettenkennung.Checked = True Then
            Call SetGrey()
            FirstCuvette = "10"
            lblCal10.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal10.ForeColor = Color.FromArgb(0, 210, 0)
        End If

    End Sub

    Private Sub lblCal14_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCal14.DoubleClick

        If chkKüvettenkennung.Checked = True Then
            Call SetGrey()
            FirstCuvette = "14"
            lblCal14.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal14.ForeColor = Color.FromArgb(0, 210, 0)
        End If

    End Sub

    Private Sub lblCal20_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCal20.DoubleClick

        If chkKüvettenkennung.Checked = True Then
            Call SetGrey()
            FirstCuvette = "20"
            lblCal20.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal20.ForeColor = Color.FromArgb(0, 210, 0)
        End If

    End Sub

    Private Sub lblCal40_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCal40.DoubleClick

        If chkKüvettenkennung.Checked = True Then
            Call SetGrey()
            FirstCuvette = "40"
            lblCal40.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal40.ForeColor = Color.FromArgb(0, 210, 0)
        End If

    End Sub

    Private Sub lblCal50_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCal50.DoubleClick

        If chkKüvettenkennung.Checked = True Then
            Call SetGrey()
            FirstCuvette = "50"
            lblCal50.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal50.ForeColor = Color.FromArgb(0, 210, 0)
        End If

    End Sub

    ''' <summary>
    ''' Restores the unselected look on all five labels; the grey colour does not match the green
    ''' that GetCuvetteFromLabel tests for.
    ''' </summary>
    Private Sub SetGrey()

        lblCal50.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal20.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal40.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal14.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal10.Font = New Font("Arial", 8, FontStyle.Regular)

        lblCal50.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal20.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal40.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal14.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal10.ForeColor = Color.FromArgb(150, 150, 150)

    End Sub

    ''' <summary>
    ''' Returns the cuvette whose label is green, checking 10, 14, 20, 40 and 50 in that order, so
    ''' the first match wins; with no green label it returns String.Empty. Color equality also
    ''' compares whether a colour is named, so only a colour built with Color.FromArgb(0, 210, 0)
    ''' matches, not a named colour with the same RGB values.
    ''' </summary>
    Private Function GetCuvetteFromLabel() As String

        If lblCal10.ForeColor = Color.FromArgb(0, 210, 0) Then
            Return "10"
        ElseIf lblCal14.ForeColor = Color.FromArgb(0, 210, 0) Then
            Return "14"
        ElseIf lblCal20.ForeColor = Color.FromArgb(0, 210, 0) Then
            Return "20"
        ElseIf lblCal40.ForeColor = Color.FromArgb(0, 210, 0) Then
            Return "40"
        ElseIf lblCal50.ForeColor = Color.FromArgb(0, 210, 0) Then
            Return "50"
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Replaces ExTable with a new empty table, so any earlier rows are discarded. Most column
    ''' names come from the language lookups and therefore change with the active language.
    ''' Columns.Add throws if two names are equal, for example a translation that matches "WL", "ID"
    ''' or "T"; the error is logged and the table is left with only the columns added before the
    ''' failure.
    ''' </summary>
    Private Sub CreateExTable()

        Dim XML_Str(20) As String

        Try


            XML_Str(0) = MyParent._lang.GetLangVal("XML_Photometer", "Nummer")

            XML_Str(1) = MyParent._lang.GetLangVal("XML_Photometer", "Name")

            XML_Str(2) = MyParent._lang.GetLangVal("XML_Photometer", "Ort")

            XML_Str(3) = MyParent._lang.GetLangVal("XML_Photometer", "Datum")

            XML_Str(4) = MyParent._lang.GetLangVal("XML_Photometer", "Zeit")

            XML_Str(5) = MyParent._lang.GetLangVal("XML_Photometer", "Zähler ") 'Vorsicht, Leerzeichen dürfen nicht vergessen werden, da Oracle für das Feld keinen Alias unterstützt.
            'Für Testzwecke kann man dieses Feld mit Select  * From Ergebnis x WHERE x."Zähler" = 8 abfragen
            'Weitere Felder in der Select-Anweisung beziehen sich immer auf die Urzustandsversion dieser Tabelle
            'Die Select-Anweisung richtet sich nach den definierten Schlüsselfeldern von Oracle.
            'Wenn keine Schüssel deklariert sind, so kann nur über das Oracle SQL-Tool  gearbeitet werden.

            XML_Str(6) = MyParent._lang.GetLangVal("XML_Photometer", "Wert")

            XML_Str(7) = MyParent._lang.GetLangVal("XML_Photometer", "Einheit")

            XML_Str(8) = MyParent._lang.GetLangVal("XML_Photometer", "Bemerkung")

            XML_Str(9) = MyParent._lang.GetLangVal("XML_Photometer", "Verdünnung")

            XML_Str(10) = MyParent._lang.GetLangVal("XML_Photometer", "Anwender")

            XML_Str(11) = MyParent._lang.GetLangVal("XML_Photometer", "SN")

            XML_Str(12) = MyParent._lang.GetLangVal("XML_Photometer", "Digits")

            XML_Str(13) = MyParent._lang.GetLangVal("XML_Photometer", "SendTo")

            XML_Str(14) = MyParent._lang.GetLangVal("XML_Photometer", "ST_CONC")

            XML_Str(15) = MyParent._lang.GetLangVal("XML_Photometer", "ST_CONC_D")

            XML_Str(16) = MyParent._lang.GetLangVal("XML_Photometer", "LOT_TEST")

            XML_Str(17) = MyParent._lang.GetLangVal("XML_Photometer", "LOT_ST")

            XML_Str(18) = "IQC_M_Counter"

            XML_Str(19) = MyParent._lang.GetLangVal("frmStandard", "SAK")

            XML_Str(20) = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

            '***********************************************************
            'Die Tabelle erstellen zum Einlesen der Ergebnisse
            '***********************************************************

            ExTable = New DataTable
            ExTable.Locale = CI

            ' The column order here sets the column positions in ExTable, and code that fills rows
            ' by index must follow it.
            ExTable.Columns.Add("Index", Type.GetType("System.Int32"))
            ExTable.Columns.Add("WL", Type.GetType("System.String"))
            ExTable.Columns.Add(XML_Str(7), Type.GetType("System.String"))
            ExTable.Columns.Add(XML_Str(1), Type.GetType("System.String"))
            ExTable.Columns.Add(XML_Str(2), Type.GetType("System.String"))
            ExTable.Columns.Add("ID", Type.GetType("System.String"))
            ' Extinction, T, SAK, F4 to F0 and the result are typed Double and the dilution Int32,
            ' so values stored in them must convert to numbers, unlike the strings used when
            ' printing.
            ExTable.Columns.Add(XML_Str(20), Type.GetType("System.Double")) 'Extinktion
            ExTable.Columns.Add("T", Type.GetType("System.Double"))
            ExTable.Columns.Add(XML_Str(19), Type.GetType("System.Double")) 'SAK
            ExTable.Columns.Add("F4", Type.GetType("System.Double"))
            ExTable.Columns.Add("F3", Type.GetType("System.Double"))
            ExTable.Columns.Add("F2", Type.GetType("System.Double"))
            ExTable.Columns.Add("F1", Type.GetType("System.Double"))
            ExTable.Columns.Add("F0", Type.GetType("System.Double"))
            ExTable.Columns.Add(XML_Str(9), Type.GetType("System.Int32"))
            ExTable.Columns.Add(XML_Str(6), Type.GetType("System.Double"))
            ExTable.Columns.Add(XML_Str(3), Type.GetType("System.String"))
            ExTable.Columns.Add(XML_Str(4), Type.GetType("System.String"))
            ExTable.Columns.Add(XML_Str(10), Type.GetType("System.String"))
            ExTable.Columns.Add(XML_Str(11), Type.GetType("System.String"))

        Catch ex As Exception
            ' Errors from this method are logged under the name "Sub CreateDataTable".
            WriteError("Sub CreateDataTable", ex)
        Finally
            XML_Str = Nothing
            XML_Str = Nothing
        End Try

    End Sub

End Class
