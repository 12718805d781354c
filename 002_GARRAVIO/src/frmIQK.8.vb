' Draws the result section of a printed sheet onto the Graphics of a PrintPageEventArgs, using the
' current text of the form's labels, text boxes and list selections plus form-level values such as
' IsIQK, Sollwert, Delta, Grenzwert and Toleranz. PrintPartTwo and PrintPartThree write labelled
' headings and values down the left side and hand the advanced y back to the caller by reference.
' PrintPartFour draws the result rectangle, a light-gray column grid, a second 25-column box below
' it and horizontal row lines at the caller's L() positions. PrintPartFive fills up to 25 of those
' columns with rows from a DataView, one column per row, colouring each and adding flag letters.
' PrintPartFour and PrintPartFive must get the same Breite and L() so that text lands inside the
' grid cells. Every method catches its own exceptions and passes them to WriteError, so a failure
' leaves the page partly drawn instead of stopping the print.
Partial Friend Class frmIQK
    Inherits System.Windows.Forms.Form

#Region "PrintPage IQK, RENSATO"

    ''' <summary>
    ''' Druckt den Ergebnisteil = BOX 2  im PrintPage Event
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <remarks>PrintDokument Printpage (oder BDocEnquete PrintPage)</remarks>
    Private Sub PrintPartTwo(ByRef e As Printing.PrintPageEventArgs, ByRef X As Single, ByRef y As Single)
        ' Draws four label/value blocks (range, standard name, target or limit value, control
        ' limits) and then the serial number, moving y down as it goes. Each block starts 30 units
        ' below the last, and each value sits 1.3 line heights below its bold heading. Because y
        ' is ByRef, the caller continues from wherever this method stops.
        Dim Stringvalue As String = String.Empty
        Dim Zeilenabstand As Single = 0
        Dim pos As Integer = 0
        Dim st1, st2, st3 As String
        st1 = String.Empty
        st2 = String.Empty
        st3 = String.Empty
        Try

            y = y + 30

            Using brush1 As New SolidBrush(Color.Black)
                Stringvalue = MyParent._lang.GetLangVal("frmIQK", "Bereich") & " :"
                ' The height of "TEST" in 9 pt regular is the line-height unit for every offset in
                ' this method, including those under bold headings.
                Using Font9Normal As New Font("Arial", 9, FontStyle.Regular) 'wegen Zeilenabstand
                    Dim Zeilengröße As SizeF = e.Graphics.MeasureString("TEST", Font9Normal)
                    Zeilenabstand = Zeilengröße.Height
                End Using
                Using myFont As New Font("Arial", 9, FontStyle.Bold)
                    e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                End Using
                y = y + (Zeilenabstand * 1.3)

                ' The range line is drawn only when the lower bound label has text, and y is not
                ' moved for it; the next 30-unit step provides the gap.
                If lbltxtBereichVon.Text.Trim <> String.Empty Then

                    Using myFont As New Font("Arial", 9, FontStyle.Regular)
                        Stringvalue = lbltxtBereichVon.Text & " - " & lbltxtBereichBis.Text & " " & lbltxtEinheit.Text
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                    End Using

                End If

                '============================================================

                y = y + 30
                Stringvalue = MyParent._lang.GetLangVal("frmIQK", "Bezeichnung") & " :"
                Using myFont As New Font("Arial", 9, FontStyle.Bold)
                    e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                End Using
                y = y + (Zeilenabstand * 1.3)

                ' This writes the trimmed text back into the text box, so printing also changes
                ' what the form shows.
                txtStandard.Text = txtStandard.Text.Trim
                st3 = String.Empty

                ' With a standard selected and a method shown, a long name is split over up to
                ' three lines. Example: "ABCDEFGHIJKL MNOPQRST/UVWXY" has its first space at index
                ' 12, so st1 = "ABCDEFGHIJKL " and st2 = "MNOPQRST/UVWXY" (14 chars). The slash is
                ' at index 8, so st2 becomes "MNOPQRST" and st3 becomes "UVWXY".
                If lstStandard2.SelectedIndex > -1 And lbltxtMethode.Text.Trim <> String.Empty Then
                    If txtStandard.Text.Length > 10 Then
                        ' The search starts at index 10, so pos is either -1 or at least 10, and
                        ' the test below only separates found from not found.
                        pos = txtStandard.Text.IndexOf(" ", 10, StringComparison.Ordinal)

                        If pos > 0 Then
                            st1 = txtStandard.Text.Substring(0, pos + 1)
                            st2 = txtStandard.Text.Substring(pos + 1)

                            ' st2 is split at a slash only when it is longer than 12 chars and the
                            ' slash sits at index 7 or later; otherwise it stays on one line.
                            If st2.Length > 12 Then
                                pos = st2.IndexOf("/", 7, StringComparison.Ordinal)
                                If pos > 0 Then
                                    st3 = st2.Substring(pos + 1)
                                    st3 = st3.Trim()

                                    st2 = st2.Substring(0, pos)
                                    st2 = st2.Trim()
                                End If
                            End If
                        Else
                            ' If there is no space after the tenth character, the name is cut to
                            ' its first 13 characters and printed on one line.
                            If txtStandard.Text.Length < 14 Then
                                Stringvalue = txtStandard.Text
                            Else
                                Stringvalue = txtStandard.Text.Substring(0, 13)
                            End If
                        End If
                    Else
                        Stringvalue = txtStandard.Text
                    End If

                    ' st1 is still empty only when no split happened, so the shortened or whole
                    ' name takes its place.
                    If st1 = String.Empty Then
                        st1 = Stringvalue
                    End If

                    Using myFont As New Font("Arial", 9, FontStyle.Regular)
                        Using myFont4 As New Font("Arial", 8, FontStyle.Regular)
                            ' st1 is drawn in 9 pt slightly above y, while st2 and st3 are drawn
                            ' in 8 pt one and two line heights lower. y still moves down by only
                            ' one line height, and the following 30-unit step has to cover the
                            ' extra lines.
                            If st3 = String.Empty Then
                                e.Graphics.DrawString(st1, myFont, brush1, X, y - 0.1 * Zeilenabstand)
                                e.Graphics.DrawString(st2, myFont4, brush1, X, y + 0.9 * Zeilenabstand)
                            Else
                                e.Graphics.DrawString(st1, myFont, brush1, X, y - 0.1 * Zeilenabstand)
                                e.Graphics.DrawString(st2, myFont4, brush1, X, y + 0.9 * Zeilenabstand)
                                e.Graphics.DrawString(st3, myFont4, brush1, X, y + 1.9 * Zeilenabstand)
                            End If
                            y = y + Zeilenabstand

                        End Using

                    End Using
                Else
                    ' Without a selected standard or method text, only the name cut to 13
                    ' characters is printed, on a single line.
                    txtStandard.Text = txtStandard.Text.Trim
                    If txtStandard.Text.Length < 14 Then
                        Stringvalue = txtStandard.Text
                    Else
                        Stringvalue = txtStandard.Text.Substring(0, 13)
                    End If
                    Using myFont As New Font("Arial", 9, FontStyle.Regular)
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                    End Using
                End If

                y = y + 30
                'Wenn NCSet JUSTIQK ist dann kann man den Sollwert anzeigen
                If IsIQK Then
                    Stringvalue = MyParent._lang.GetLangVal("PR", "Sollwert") & " :"
                    Using myFont As New Font("Arial", 9, FontStyle.Bold)
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                        y = y + (Zeilenabstand * 1.3)
                    End Using

                    ' Concentration and Tolerance of the selected standard are stored in the
                    ' form-level fields Sollwert and Delta, so they keep these values after
                    ' printing. Stellen is set to 1.
                    If lstStandard2.SelectedIndex > -1 Then
                        Sollwert = NCTest.Standards(lstStandard2.SelectedIndex).Concentration
                        Delta = NCTest.Standards(lstStandard2.SelectedIndex).Tolerance
                        Stellen = 1
                    End If

                    ' A target of zero or below prints the heading with no value under it.
                    If Sollwert > 0 Then
                        Using myFont As New Font("Arial", 9, FontStyle.Regular)
                            Stringvalue = Sollwert.ToString(CI) & " " & lbltxtEinheit.Text
                            e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                        End Using
                    End If
                Else
                    ' The limit block, heading and value, appears only when the limit text box has
                    ' text; otherwise y moves on by the 30 units alone.
                    If txtGrenzwert.Text.Trim <> String.Empty Then
                        Using myFont As New Font("Arial", 9, FontStyle.Regular)
                            Using myFont3 As New Font("Arial", 9, FontStyle.Bold)
                                Stringvalue = MyParent._lang.GetLangVal("frmIQK", "Grenzwert") & " :"
                                e.Graphics.DrawString(Stringvalue, myFont3, brush1, X, y)
                                y = y + (Zeilenabstand * 1.3)

                                Stringvalue = txtGrenzwert.Text & " " & lblEinheit2.Text
                                e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)
                            End Using
                        End Using
                    End If
                End If

                y = y + 30

                Stringvalue = MyParent._lang.GetLangVal("frmIQK", "Kontrollgrenzen") & " :"
                Using myFont As New Font("Arial", 9, FontStyle.Bold)
                    e.Graphics.DrawString(Stringvalue, myFont, brush1, X, y)

                End Using

                y = y + (Zeilenabstand * 1.3)

                If IsIQK Then
                    If lbltxtGrenzeVon.Text.Trim <> String.Empty Then
                        Stringvalue = lbltxtGrenzeVon.Text & " - " & lbltxtGrenzeBis.Text & " " & lbltxtEinheit.Text
                    Else
                        Stringvalue = String.Empty
                    End If
                Else
                    ' In the non-IQK case the limits are computed as Grenzwert ± Toleranz and need
                    ' both values above zero. Example: Grenzwert 11.5 and Toleranz 1.25 give
                    ' "10.25 - 12.75" followed by the unit.
                    If Grenzwert > 0 And Toleranz > 0 Then
                        Stringvalue = (Grenzwert - Toleranz).ToString(CI) & " - " & (Grenzwert + Toleranz).ToString(CI) & " " & lblEinheit2.Text
                    Else
                        Stringvalue = String.Empty
                    End If
                End If

                Using myFont1 As New Font("Arial", 9, FontStyle.Regular)
                    ' The length test uses the trimmed text, but the space search at index 13 runs
                    ' on the untrimmed text. Example: "10.25 - 12.75 mg/l" has a space at 13,
                    ' giving st1 "10.25 - 12.75" and st2 "mg/l" on two lines. "4.5 - 5.5 mg/l" has
                    ' no space at 13 or later, so it stays one line, drawn lower down.
                    If Stringvalue.Trim.Length > 13 Then
                        pos = Stringvalue.IndexOf(" ", 13, StringComparison.Ordinal)

                        If pos > 0 Then
                            st1 = Stringvalue.Substring(0, pos)
                            st2 = Stringvalue.Substring(pos + 1)

                            e.Graphics.DrawString(st1, myFont1, brush1, X, y - 0.1 * Zeilenabstand)
                            e.Graphics.DrawString(st2, myFont1, brush1, X, y + 0.9 * Zeilenabstand)

                            ' The two-line case moves y by only 0.3 line heights, while the
                            ' one-line case below moves it 1.3 line heights.
                            y = y + 0.3 * Zeilenabstand
                        Else
                            e.Graphics.DrawString(Stringvalue, myFont1, brush1, X, y + 0.9 * Zeilenabstand)
                            y = y + 1.3 * Zeilenabstand
                        End If
                    Else
                        ' An empty limit string, including the case where Grenzwert or Toleranz is
                        ' not positive, draws nothing under the heading.
                        If Stringvalue.Trim.Length > 0 Then
                            e.Graphics.DrawString(Stringvalue, myFont1, brush1, X, y)
                        End If
                    End If

                    y = y + 30
                    Using myFont2 As New Font("Arial", 9, FontStyle.Bold)
                        Stringvalue = MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " :"
                        e.Graphics.DrawString(Stringvalue, myFont2, brush1, X, y)
                    End Using

                    y = y + (Zeilenabstand * 1.3)
                    ' Seriennummer is drawn as it stands, with no trimming or length limit.
                    Stringvalue = Seriennummer

                    e.Graphics.DrawString(Stringvalue, myFont1, brush1, X, y)
                End Using

            End Using

        Catch ex As Exception
            ' The error is logged and not rethrown, so y keeps whatever value it had reached when
            ' the failure happened.
            WriteError("Sub PrintPartTwo", ex)
        Finally
            ' Only locals are reset here; the ByRef y advanced above is left as it is.
            Zeilenabstand = 0
            pos = 0
            st1 = String.Empty
            st2 = String.Empty
            st3 = String.Empty
            Stringvalue = String.Empty

            st1 = Nothing
            st2 = Nothing
            st3 = Nothing
            Stringvalue = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Druckt den Ergebnisteil = BOX 3 im PrintPage Event links
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="X"></param>
    ''' <param name="y"></param>
    ''' <remarks>PrintDokument Printpage (oder BDocEnquete PrintPage)</remarks>
    Private Sub PrintPartThree(ByRef e As Printing.PrintPageEventArgs, ByRef X As Single, ByRef y As Single)
        ' Draws only the bold headings of the left column: values, date, test lot, standard lot or
        ' place, user, and status. The text goes at fixed page y positions (408 to 718), not at y.
        ' The y changes add up to +260 in total, because the +line height and -line height steps
        ' cancel out.
        Dim Stringvalue As String = String.Empty
        Dim Zeilenabstand As Single = 0
        Try

            y = y + 55
            Using brush1 As New SolidBrush(Color.Black)
                Using myFont As New Font("Arial", 9, FontStyle.Bold)
                    Using Font9Normal As New Font("Arial", 9, FontStyle.Regular) 'Damit der Abstand richtig ist

                        ' The line height is measured from regular 9 pt text, yet it is only used
                        ' in the paired y steps below, which cancel each other.
                        Dim Zeilengröße As SizeF = e.Graphics.MeasureString("TEST", Font9Normal)
                        Zeilenabstand = Zeilengröße.Height
                        Stringvalue = MyParent._lang.GetLangVal("General", "Werte") & " :"
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, 408)
                        y = y + Zeilenabstand
                        ' Under the values heading, the unit label and Kenngröße are printed 15
                        ' units lower, in regular type.
                        Stringvalue = lbltxtEinheit.Text & " " & Kenngröße
                        e.Graphics.DrawString(Stringvalue, Font9Normal, brush1, X, 423)
                        y = y - Zeilenabstand

                        '================================================================

                        y = y + 55
                        Stringvalue = MyParent._lang.GetLangVal("General", "Datum") & " :"
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, 463)

                        '================================================================

                        y = y + 50
                        ' The test lot heading exists only in IQK mode, but y moves on by 50
                        ' either way, so the rows below keep their spacing.
                        If IsIQK Then
                            Stringvalue = MyParent._lang.GetLangVal("frmIQK", "TestLOT") & " :"
                            e.Graphics.DrawString(Stringvalue, myFont, brush1, X, 513)
                        End If

                        '================================================================

                        y = y + 50
                        ' The same row holds either the standard lot heading (IQK) or the
                        ' "Photometer"/"Ort2" text.
                        If IsIQK Then
                            Stringvalue = MyParent._lang.GetLangVal("frmIQK", "StandardLOT") & " :"
                        Else
                            Stringvalue = MyParent._lang.GetLangVal("Photometer", "Ort2") & " :"
                        End If
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, 563)

                        '================================================================

                        y = y + 50
                        Stringvalue = MyParent._lang.GetLangVal("General", "Anwender") & " :"
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, 613)

                        '================================================================

                        Stringvalue = MyParent._lang.GetLangVal("frmProbenwechsler", "Status") & " :"
                        ' The status heading has no y step after it, so y ends at the user row's
                        ' value.
                        e.Graphics.DrawString(Stringvalue, myFont, brush1, X, 718)

                        '================================================================

                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteError("Sub PrintPartThree", ex)

        Finally
            Stringvalue = String.Empty
            Stringvalue = Nothing
            Zeilenabstand = 0
        End Try

    End Sub

    ''' <summary>
    ''' zeichnet die Umrandung der Ergebnisse bzw. Methode RENSATO
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="X"></param>
    ''' <param name="y"></param>
    ''' <param name="Rechteck"></param>
    ''' <param name="Y2"></param>
    ''' <param name="L"></param>
    ''' <param name="Breite"></param>
    ''' <param name="iy"></param>
    ''' <remarks> PrintDokument Printpage (oder BDocEnquete PrintPage)</remarks>
    Private Sub PrintPartFour(ByRef e As Printing.PrintPageEventArgs, ByRef X As Single, ByRef y As Single, ByRef Rechteck As Rectangle, ByRef Y2 As Single, ByRef L() As Integer, ByVal Breite As Integer, ByVal iy As Integer)
        ' Draws an upper rectangle with light-gray column lines, then a second box 30 units below
        ' it with 25 black-bordered columns. After that it draws horizontal lines from x = 20 to
        ' the right edge of that box at the L() positions. Rechteck and X are ByRef, so the caller
        ' gets the second box's rectangle back, and in non-IQK mode X is set to 610.
        Dim Stringvalue As String = String.Empty
        Dim Zeilenabstand As Single = 0
        Dim X1 As Integer = 150
        Dim Y1 As Integer = 0

        Dim LF As Integer = Breite - 200
        ' LF / 26 is a floating division converted to Integer. Example: Breite 800 gives LF 600,
        ' and 600 / 26 = 23.08, so Kasten = 23.
        Dim Kasten As Integer = LF / 26
        ' Kasten2 is computed once from the incoming y and Y2, before anything is drawn, and
        ' becomes the height of the lower box.
        Dim Kasten2 As Integer = CInt(y - Y2) + 80
        Dim Lnr1 As Integer = 0

        Try

            Using myFont As New Font("Arial", 14, FontStyle.Bold)
                Dim Zeilengröße As SizeF = e.Graphics.MeasureString("TEST", myFont)
                Zeilenabstand = Zeilengröße.Height
            End Using
            ' The upper rectangle starts three 14 pt bold line heights below iy and is 352 - iy -
            ' 60 high, so its bottom edge sits at iy + 3 line heights + 292 - iy.
            Y1 = iy + Zeilenabstand * 3
            Rechteck.X = X1
            Rechteck.Y = Y1
            Rechteck.Width = LF '750 = ca nach Kreuz
            Rechteck.Height = 352 - iy - 60
            'Zeichne jetzt das Resultat Rechteck

            Using brush1 As New SolidBrush(Color.Black)
                Using myPen As New Pen(Color.Black, 1)
                    e.Graphics.DrawRectangle(myPen, Rechteck)

                    ' Only outside IQK mode are the mean and standard deviation written inside the
                    ' upper rectangle: the mean in bold at x 160, the deviation in regular at x
                    ' 610.
                    If IsIQK = False Then
                        Using myFont As New Font("Arial", 10, FontStyle.Bold)
                            Using myFont1 As New Font("Arial", 10, FontStyle.Regular)
                                Stringvalue = MyParent._lang.GetLangVal("frmIQK", "MTW") & " = " & _
                                Mittelwert.ToString(CI) & " " & lbltxtEinheit.Text
                                e.Graphics.DrawString(Stringvalue, myFont, brush1, X1 + 10, Y1 + 35 + 5)

                                X = 4 * X1 + 10
                                Stringvalue = MyParent._lang.GetLangVal("frmIQK", "Stdabw") & " = " & _
                                Stdabw.ToString(CI) & " " & lbltxtEinheit.Text
                                e.Graphics.DrawString(Stringvalue, myFont1, brush1, 4 * X1 + 10, Y1 + 35)
                            End Using
                        End Using
                    End If

                    '================= Senkrechte Striche ==l== l==================================

                    Using grayPen As New Pen(Color.LightGray, 1)
                        ' The 25 gray lines at 150 + i·Kasten divide the upper rectangle into 26
                        ' strips; the last strip is whatever remains of LF.
                        For i As Integer = 1 To 25
                            Lnr1 = X1 + i * Kasten
                            e.Graphics.DrawLine(grayPen, Lnr1, Y1, Lnr1, Y1 + (352 - iy) - 60)
                        Next
                    End Using

                    ' The lower box is shifted half a column to the right and is exactly 25
                    ' columns wide. Example: Kasten 23 gives X1 = 150 + 11.5 = 162 after rounding,
                    ' and a width of 575.
                    X1 = 150 + Kasten / 2
                    Y1 = CInt(iy + Zeilenabstand * 3) + (352 - iy) - 30
                    LF = 25 * Kasten
                    Rechteck.X = X1
                    Rechteck.Y = Y1
                    Rechteck.Width = LF
                    Rechteck.Height = Kasten2

                    e.Graphics.DrawRectangle(myPen, Rechteck)
                    ' After this loop Lnr1 holds the x of the last line (X1 + 25·Kasten), which is
                    ' the right end of the horizontal lines below.
                    For i As Integer = 1 To 25
                        Lnr1 = X1 + i * Kasten
                        e.Graphics.DrawLine(myPen, Lnr1, Y1, Lnr1, Y1 + Kasten2)
                    Next

                    e.Graphics.DrawLine(myPen, 20, L(0), Lnr1, L(0))
                    e.Graphics.DrawLine(myPen, 20, L(1), Lnr1, L(1))
                    ' The L(2) line is drawn only in IQK mode, but L must still have at least five
                    ' entries because L(3) and L(4) are always read.
                    If Me.IsIQK Then
                        e.Graphics.DrawLine(myPen, 20, L(2), Lnr1, L(2))
                    End If
                    e.Graphics.DrawLine(myPen, 20, L(3), Lnr1, L(3))
                    e.Graphics.DrawLine(myPen, 20, L(4), Lnr1, L(4))
                End Using
            End Using

        Catch ex As Exception
            ' Errors are logged; lines already drawn stay on the page.
            WriteError("Sub PrintPartFour", ex)
        Finally
            Stringvalue = String.Empty
            Stringvalue = Nothing

            Zeilenabstand = 0
            X1 = 0
            Y1 = 0
            LF = 0
            Kasten = 0
            Kasten2 = 0
            Lnr1 = 0

        End Try

    End Sub

    ''' <summary>
    ''' Druckt die Ergebniswerte = Box 4
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="dv1"></param>
    ''' <param name="L"></param>
    ''' <param name="IsOut"></param>
    ''' <param name="Breite"></param>
    ''' <remarks>Überarbeitete Version für RENSATO 
    ''' PrintDokument Printpage (oder BDocEnquete PrintPage)</remarks>
    Private Sub PrintPartFive(ByRef e As Printing.PrintPageEventArgs, ByRef dv1 As DataView, ByRef L() As Integer, ByRef IsOut() As Boolean, ByVal Breite As Integer)

        ' Writes one vertical text column per DataView row into the 25-column box from
        ' PrintPartFour. Each column holds the value, the date and time, two notes, the user and a
        ' flag string, all in one brush colour. It also marks rows with a zero or negative value
        ' in IsOut and runs only when no standard is selected in lstStandard2.
        Dim myValue As String = String.Empty
        Dim Zahl As Double = -99
        Dim Fstring As String = String.Empty
        Dim Warn1 As String = String.Empty
        Dim Warn2 As String = String.Empty
        Dim AnwenderName As String = String.Empty

        Dim Zeit As String = String.Empty
        Dim Messdatum As String = String.Empty
        Dim NTU As Integer = -99
        Dim SetNTU As Integer = -99
        Dim x As Integer = -99
        Dim y As Integer = -99
        Dim s As Integer = -1
        Dim LF As Integer = Breite - 200
        ' Kasten1 uses the same formula as Kasten in PrintPartFour, so given the same Breite each
        ' column's x matches a grid cell.
        Dim Kasten1 As Integer = LF / 26


        '===============================================
        '===============================================

        Try

            Using brush1 As New SolidBrush(Color.Black)
                Using brush2 As New SolidBrush(Color.Red)
                    Using brush4 As New SolidBrush(Color.DarkOrange)

                        Using verticalFormat As New StringFormat
                            ' DirectionVertical turns each string to run downward, so long values
                            ' fit into a narrow column.
                            verticalFormat.FormatFlags = StringFormatFlags.DirectionVertical

                            'gültig für RENSATO.
                            If lstStandard2.SelectedIndex = -1 Then
                                ' ErsteZeile is a form-level start row; a negative value is
                                ' corrected to 0 in the field itself.
                                If ErsteZeile < 0 Then ErsteZeile = 0

                                ' s counts printed columns from -1, so the first row lands in
                                ' column 0. IsOut is indexed by the row number k, so it needs
                                ' entries up to ErsteZeile + 25 or up to the last row.
                                For k As Integer = ErsteZeile To dv1.Count - 1
                                    IsOut(k) = False

                                    s = s + 1

                                    ' The exit test runs after IsOut(k) is cleared and s is
                                    ' raised, so rows ErsteZeile to ErsteZeile + 24 are drawn (25
                                    ' columns), and row ErsteZeile + 25 is only reset in IsOut.
                                    If k = ErsteZeile + 25 Then Exit For

                                    ' A missing value in column 4 is written back into the
                                    ' DataView row as 0, so it later takes the zero path with its
                                    ' remark and the R flag.
                                    If dv1.Item(k).Row.Item(4) Is DBNull.Value Then
                                        dv1.Item(k).Row.Item(4) = 0
                                    End If

                                    ' Commas become dots before Val, which reads only a dot as the
                                    ' decimal sign. Example: "1,5" becomes "1.5", then 1.5,
                                    ' formatted with the method's digits. Commas in the formatted
                                    ' output are turned into dots again.
                                    myValue = dv1.Item(k).Row.Item(4).ToString
                                    myValue = myValue.Replace(",", ".")
                                    myValue = Format(Val(myValue), GetFormatString(MethodenDigits))
                                    myValue = myValue.Replace(",", ".")


                                    Dim brushcolor As Brush = brush1
                                    Fstring = String.Empty
                                    NTU = CInt(dv1.Item(k).Row.Item(XMLNames(22)))
                                    SetNTU = CInt(dv1.Item(k).Row.Item(XMLNames(23)))
                                    Zeit = dv1.Item(k).Row.Item(XMLNames(4)).ToString
                                    ' When NTU is higher than SetNTU the value prints
                                    ' orange with flag T, and the NTU reading with "NTU" is
                                    ' added beside it. Any red condition below replaces the orange
                                    ' brush but keeps the T.
                                    If NTU > SetNTU Then
                                        brushcolor = brush4
                                        Fstring = Fstring & "T"
                                    End If


                                    ' Zahl is read from the row itself, not from the formatted
                                    ' string, so the checks below use the unrounded value.
                                    Zahl = CDbl(dv1.Item(k).Row.Item(4))

                                    ' A zero value is replaced on the sheet by the text from
                                    ' GetRemark, is shown in red with an R flag, and is marked
                                    ' out. Flags add up, so a turbid zero row shows "TR".
                                    If Zahl = 0 Then
                                        myValue = GetRemark(dv1.Item(k).Row)
                                        brushcolor = brush2
                                        Fstring = Fstring & "R"
                                        IsOut(k) = True
                                    End If
                                    ' Negative values are red and marked out as well; R is added
                                    ' only if it is not already there.
                                    If Zahl < 0 Then
                                        brushcolor = brush2
                                        If Fstring.IndexOf("R", StringComparison.Ordinal) < 0 Then
                                            Fstring = Fstring & "R"
                                        End If
                                        IsOut(k) = True
                                    End If

                                    ' Outside IQK mode, lstAuswertung picks the check. Indexes 0
                                    ' and 1 with Grenzwert > 0 check the Grenzwert ± Toleranz
                                    ' limits (C), and index 0 also checks Sollwert ± 2·Delta
                                    ' ("20"). Without a positive Grenzwert, the 2·Delta check adds
                                    ' "20" for index 0 and R otherwise. Index 2 and above use
                                    ' 2·Delta with an S flag.
                                    If Me.IsIQK = False Then
                                        If lstAuswertung.SelectedIndex < 2 Then
                                            If Grenzwert > 0 Then
                                                If Zahl < Grenzwert - Toleranz Or Zahl > Grenzwert + Toleranz Then
                                                    brushcolor = brush2
                                                    Fstring = Fstring & "C"
                                                End If
                                                If lstAuswertung.SelectedIndex = 0 Then
                                                    If Zahl < Sollwert - Delta * 2 Or Zahl > Sollwert + Delta * 2 Then
                                                        brushcolor = brush2
                                                        Fstring = Fstring & "20"
                                                    End If
                                                End If
                                            Else
                                                ' Example: Sollwert 10 and Delta 0.5 give the band 9
                                                ' to 11, so 11.2 is red while 10.6 passes.
                                                If Zahl < Sollwert - Delta * 2 Or Zahl > Sollwert + Delta * 2 Then
                                                    brushcolor = brush2
                                                    If lstAuswertung.SelectedIndex = 0 Then
                                                        If Fstring.IndexOf("20", StringComparison.Ordinal) < 0 Then
                                                            Fstring = Fstring & "20"
                                                        End If
                                                    Else
                                                        If Fstring.IndexOf("R", StringComparison.Ordinal) < 0 Then
                                                            Fstring = Fstring & "R"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If Zahl < Sollwert - Delta * 2 Or Zahl > Sollwert + Delta * 2 Then
                                                brushcolor = brush2
                                                Fstring = Fstring & "S"
                                            End If
                                        End If
                                    Else
                                        ' IQK mode uses the single tolerance band. Example:
                                        ' Sollwert 10 and Delta 0.5 give 9.5 to 10.5, so 10.6 is
                                        ' red with flag C. This check does not change IsOut.
                                        If Zahl < Sollwert - Delta Or Zahl > Sollwert + Delta Then
                                            brushcolor = brush2
                                            Fstring = Fstring & "C"
                                        End If
                                    End If

                                    Messdatum = dv1.Item(k).Row.Item(3).ToString

                                    '============
                                    If IsIQK Then
                                        ' In IQK mode the two note columns (9 and 10) are cut to 7
                                        ' characters to fit their cells. Otherwise column 2 is
                                        ' shown untrimmed and the second note is blank.
                                        Warn1 = dv1.Item(k).Row.Item(9).ToString
                                        If Warn1.Length > 7 Then
                                            Warn1 = Warn1.Substring(0, 7)
                                        End If
                                        Warn2 = dv1.Item(k).Row.Item(10).ToString
                                        If Warn2.Length > 7 Then
                                            Warn2 = Warn2.Substring(0, 7)
                                        End If
                                    Else
                                        Warn1 = dv1.Item(k).Row.Item(2).ToString
                                        Warn2 = String.Empty
                                    End If
                                    AnwenderName = dv1.Item(k).Row.Item(5).ToString

                                    ' The column x is the centre of cell s in the lower box plus
                                    ' 10. Example: Kasten1 23 and s 0 give 150 + 11.5 + 0 + 10 =
                                    ' 171.5, which rounds to 172.
                                    x = 150 + Kasten1 / 2 + Kasten1 * s + 10
                                    y = L(0) - 42
                                    Using myFont As New Font("Arial", 7, FontStyle.Regular)

                                        ' A turbid row shows the value 6 units to the left and the
                                        ' NTU reading 6 units to the right, side by side in the
                                        ' same cell.
                                        If NTU > SetNTU Then
                                            e.Graphics.DrawString(myValue, myFont, brushcolor, x - 6, y, verticalFormat)
                                            e.Graphics.DrawString(NTU.ToString(CI) & " " & "NTU", myFont, brushcolor, x + 6, y, verticalFormat)
                                        Else
                                            e.Graphics.DrawString(myValue, myFont, brushcolor, x, y, verticalFormat)
                                        End If
                                        ' Each later text is placed a fixed distance above its row
                                        ' line from L(). Date and time share the cell the same way
                                        ' the value and the NTU reading do.
                                        y = L(1) - 55

                                        e.Graphics.DrawString(Messdatum, myFont, brushcolor, x - 6, y, verticalFormat)
                                        e.Graphics.DrawString(Zeit, myFont, brushcolor, x + 6, y, verticalFormat)

                                        'Umbruch möglich
                                        y = L(2) - 40
                                        e.Graphics.DrawString(Warn1, myFont, brushcolor, x, y, verticalFormat)

                                        ' Umbruch möglich
                                        y = L(3) - 40
                                        e.Graphics.DrawString(Warn2, myFont, brushcolor, x, y, verticalFormat)

                                        ' Umbruch möglich
                                        y = L(4) - 105
                                        e.Graphics.DrawString(AnwenderName, myFont, brushcolor, x, y, verticalFormat)

                                        ' The flag is the only horizontal text, placed just below
                                        ' the L(4) line. A row with no flags shows "ok" in the
                                        ' row's brush.
                                        y = L(4) + 4
                                        If Fstring = String.Empty Then
                                            Fstring = "ok"
                                        End If
                                        e.Graphics.DrawString(Fstring, myFont, brushcolor, x - 3, y)

                                    End Using

                                Next
                            End If

                            '==============================================================
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Errors are logged without rethrowing, so columns already drawn and IsOut entries
            ' already set remain.
            WriteError("Sub PrintPartFive", ex)

        Finally
            ' Only locals are cleared here; setting an Integer to Nothing makes it 0.
            myValue = String.Empty
            Zahl = 0
            Fstring = String.Empty
            Warn1 = String.Empty
            Warn2 = String.Empty

            AnwenderName = String.Empty

            Zeit = String.Empty
            Messdatum = String.Empty

            myValue = Nothing
            Fstring = Nothing
            Warn1 = Nothing
            Warn2 = Nothing

            AnwenderName = Nothing

            Zeit = Nothing
            Messdatum = Nothing
            NTU = Nothing
            SetNTU = Nothing
            x = Nothing
            y = Nothing
            s = Nothing
            LF = Nothing
            Kasten1 = Nothing
        End Try
    End Sub

#End Region 'PrintPage spezial RENSATO Arbeitsblatt


End Class
