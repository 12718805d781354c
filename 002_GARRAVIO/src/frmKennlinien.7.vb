' Builds plain-text result reports into the shared OriginalData buffer: one table comparing two
' measured solutions against target values with tolerances at several wavelengths, and one summary
' of signal statistics at five wavelengths. Both methods empty the buffer first, so whichever ran
' last decides its content, and both start with the heading Überschrift2 plus an optional document
' ID line from Guid. They only read values computed elsewhere in the class (NanoE1/NanoE2,
' NanoRes1/NanoRes2, Ergebnis1 to Ergebnis5, SN, dExt) and the reference values held by MyParent,
' so those must be filled before either method is called. Any exception goes to WriteError and is
' not rethrown, which can leave a partly written buffer.
Imports System.Windows.Forms
Imports System.Text
Imports System.Drawing.Text
Imports System.Math

Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes a semicolon-separated report with two blocks of the same shape, one per solution.
    ''' Each block has a header row, a unit row and one row per wavelength index 0 to 6. Each row
    ''' holds the wavelength, the target value, the tolerance, the allowed range, the measured value
    ''' and a localized pass or fail word. A final line reports the overall verdict from CheckAllOK.
    ''' </summary>
    Private Sub MakeNANOCHECK_Data()
        ' The arrays cover indices 0 to 8 so that the loop below can fill all nine slots. The rows
        ' written afterwards read only indices 0 to 6.
        Dim ExtMin1(8), ExtMax1(8) As String
        Dim ExtMin2(8), ExtMax2(8) As String
        Dim Tol1(8), Tol2(8) As String
        Try
            ' Empties the buffer so the report does not follow text left by an earlier call of
            ' either method.
            If OriginalData.Length > 0 Then OriginalData.Remove(0, OriginalData.Length)
            OriginalData.Append(Überschrift2 & vbNewLine)
            ' The ID line is written only when the printer settings ask for it. Otherwise the lot
            ' line follows the heading directly.
            If MyParent._Printer.UseGUID Then OriginalData.Append("Document ID : " & Guid & vbNewLine)

            ' Both verdict words are looked up once and reused in the rows below, so each row has
            ' no lookup of its own.
            Dim BESTANDEN As String = MyParent._lang.GetLangVal("PR", "Bestanden")
            Dim NICHT_BESTANDEN As String = MyParent._lang.GetLangVal("PR", "Nicht Bestanden")

            ' Precomputes the tolerance and range texts for each index. Format follows the
            ' thread's current culture, whereas the target column below uses ToString(CI), so the
            ' decimal separators of the two can differ.
            For Ind As Integer = 0 To 8
                Tol1(Ind) = Format(MyParent._Ref_Test_Values.NanoTolerance1(Ind), "0.000")
                Tol2(Ind) = Format(MyParent._Ref_Test_Values.NanoTolerance2(Ind), "0.000")
                ' The allowed range is target minus and plus tolerance, rounded to three decimals
                ' only when turned into text. For example, a target of 0.5 with a tolerance of
                ' 0.01 gives "0.490" and "0.510", written below as "0.490 - 0.510".
                ExtMin1(Ind) = Format(MyParent._Ref_Test_Values.NanoExt1(Ind) - MyParent._Ref_Test_Values.NanoTolerance1(Ind), "0.000")
                ExtMin2(Ind) = Format(MyParent._Ref_Test_Values.NanoExt2(Ind) - MyParent._Ref_Test_Values.NanoTolerance2(Ind), "0.000")
                ExtMax1(Ind) = Format(MyParent._Ref_Test_Values.NanoExt1(Ind) + MyParent._Ref_Test_Values.NanoTolerance1(Ind), "0.000")
                ExtMax2(Ind) = Format(MyParent._Ref_Test_Values.NanoExt2(Ind) + MyParent._Ref_Test_Values.NanoTolerance2(Ind), "0.000")
            Next

            ' The lot and expiry lines take the values through ToString without CI, so their
            ' format depends on the type held in NanoLOT and NanoExp.
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Charge") & " : " & MyParent._Ref_Test_Values.NanoLOT.ToString & vbNewLine)
            OriginalData.Append(MyParent._lang.GetLangVal("General", "Haltbar") & " :" & MyParent._Ref_Test_Values.NanoExp.ToString & vbNewLine)
            ' The remark line appears only when the trimmed text is not empty, so the table can
            ' start one line earlier.
            If MyParent._Ref_Test_Values.NanoRemark.Trim <> String.Empty Then
                OriginalData.Append(MyParent._Ref_Test_Values.NanoRemark.Trim & vbNewLine)
            End If


            ' Column headers for the first solution. Every field ends with ";" except the last,
            ' which ends the line, and a localized label containing ";" would shift the columns.
            OriginalData.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Sollwert") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Toleranz") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "SollBereich") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Loesung1") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "VB") & vbNewLine)

            ' The unit row lines up with the headers: a blank wavelength column, E for the target,
            ' ±E for the tolerance, E for the range, and a localized value label over the measured
            ' column.
            OriginalData.Append(" ;[E];[±E];[E];" & MyParent._lang.GetLangVal("General", "Wert") & "; " & vbNewLine)

            ' Row for index 0. Each following row repeats this pattern with the next index of
            ' NanoWL, NanoExt1, Tol1, ExtMin1/ExtMax1, NanoE1 and NanoRes1.
            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(0) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(0).ToString(CI) & ";")
            OriginalData.Append(Tol1(0) & ";")
            OriginalData.Append(ExtMin1(0) & " - " & ExtMax1(0) & ";")
            ' The measured value is rounded to three decimals for display only. The verdict comes
            ' from NanoRes1, not from comparing this text with the range.
            OriginalData.Append(Format(NanoE1(0), "0.000") & ";")
            ' A True entry prints the pass word and a False entry the fail word. Each word ends
            ' the row with a line break.
            If NanoRes1(0) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(1) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(1).ToString(CI) & ";")
            OriginalData.Append(Tol1(1) & ";")
            OriginalData.Append(ExtMin1(1) & " - " & ExtMax1(1) & ";")
            OriginalData.Append(Format(NanoE1(1), "0.000") & ";")
            If NanoRes1(1) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(2) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(2).ToString(CI) & ";")
            OriginalData.Append(Tol1(2) & ";")
            OriginalData.Append(ExtMin1(2) & " - " & ExtMax1(2) & ";")
            OriginalData.Append(Format(NanoE1(2), "0.000") & ";")
            If NanoRes1(2) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(3) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(3).ToString(CI) & ";")
            OriginalData.Append(Tol1(3) & ";")
            OriginalData.Append(ExtMin1(3) & " - " & ExtMax1(3) & ";")
            OriginalData.Append(Format(NanoE1(3), "0.000") & ";")
            If NanoRes1(3) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(4) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(4).ToString(CI) & ";")
            OriginalData.Append(Tol1(4) & ";")
            OriginalData.Append(ExtMin1(4) & " - " & ExtMax1(4) & ";")
            OriginalData.Append(Format(NanoE1(4), "0.000") & ";")
            If NanoRes1(4) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(5) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(5).ToString(CI) & ";")
            OriginalData.Append(Tol1(5) & ";")
            OriginalData.Append(ExtMin1(5) & " - " & ExtMax1(5) & ";")
            OriginalData.Append(Format(NanoE1(5), "0.000") & ";")
            If NanoRes1(5) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            ' Index 6 is the last wavelength row of the first block.
            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(6) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt1(6).ToString(CI) & ";")
            OriginalData.Append(Tol1(6) & ";")
            OriginalData.Append(ExtMin1(6) & " - " & ExtMax1(6) & ";")
            OriginalData.Append(Format(NanoE1(6), "0.000") & ";")
            If NanoRes1(6) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If
            ' The header of the second block is the same as the first except for the solution
            ' label. No blank line separates the two blocks.
            OriginalData.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Sollwert") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Toleranz") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "SollBereich") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "Loesung2") & ";")
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "VB") & vbNewLine)

            OriginalData.Append(" ;[E];[±E];[E];" & MyParent._lang.GetLangVal("General", "Wert") & "; " & vbNewLine)

            ' The rows for the second solution read NanoExt2, Tol2, ExtMin2/ExtMax2, NanoE2 and
            ' NanoRes2 with the same indices 0 to 6.
            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(0) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(0).ToString(CI) & ";")
            OriginalData.Append(Tol2(0) & ";")
            OriginalData.Append(ExtMin2(0) & " - " & ExtMax2(0) & ";")
            OriginalData.Append(Format(NanoE2(0), "0.000") & ";")
            If NanoRes2(0) Then
                ' This row fetches the verdict words through GetLangVal again rather than using
                ' BESTANDEN and NICHT_BESTANDEN. It uses the same keys, so the text is identical.
                OriginalData.Append(MyParent._lang.GetLangVal("PR", "Bestanden") & vbNewLine)
            Else
                OriginalData.Append(MyParent._lang.GetLangVal("PR", "Nicht Bestanden") & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(1) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(1).ToString(CI) & ";")
            OriginalData.Append(Tol2(1) & ";")
            OriginalData.Append(ExtMin2(1) & " - " & ExtMax2(1) & ";")
            OriginalData.Append(Format(NanoE2(1), "0.000") & ";")
            If NanoRes2(1) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(2) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(2).ToString(CI) & ";")
            OriginalData.Append(Tol2(2) & ";")
            OriginalData.Append(ExtMin2(2) & " - " & ExtMax2(2) & ";")
            OriginalData.Append(Format(NanoE2(2), "0.000") & ";")
            If NanoRes2(2) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(3) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(3).ToString(CI) & ";")
            OriginalData.Append(Tol2(3) & ";")
            OriginalData.Append(ExtMin2(3) & " - " & ExtMax2(3) & ";")
            OriginalData.Append(Format(NanoE2(3), "0.000") & ";")
            If NanoRes2(3) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(4) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(4).ToString(CI) & ";")
            OriginalData.Append(Tol2(4) & ";")
            OriginalData.Append(ExtMin2(4) & " - " & ExtMax2(4) & ";")
            OriginalData.Append(Format(NanoE2(4), "0.000") & ";")
            If NanoRes2(4) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(5) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(5).ToString(CI) & ";")
            OriginalData.Append(Tol2(5) & ";")
            OriginalData.Append(ExtMin2(5) & " - " & ExtMax2(5) & ";")
            OriginalData.Append(Format(NanoE2(5), "0.000") & ";")
            If NanoRes2(5) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If

            OriginalData.Append(MyParent._Ref_Test_Values.NanoWL(6) & ";")
            OriginalData.Append(MyParent._Ref_Test_Values.NanoExt2(6).ToString(CI) & ";")
            OriginalData.Append(Tol2(6) & ";")
            OriginalData.Append(ExtMin2(6) & " - " & ExtMax2(6) & ";")
            OriginalData.Append(Format(NanoE2(6), "0.000") & ";")
            If NanoRes2(6) Then
                OriginalData.Append(BESTANDEN & vbNewLine)
            Else
                OriginalData.Append(NICHT_BESTANDEN & vbNewLine)
            End If
            ' The overall verdict sits on one line after a space, and its outcome comes only from
            ' CheckAllOK, not from the rows printed above.
            OriginalData.Append(MyParent._lang.GetLangVal("PR", "AllOK") & " ")
            If CheckAllOK() = True Then
                OriginalData.Append(MyParent._lang.GetLangVal("PR", "JaBestanden") & vbNewLine)
            Else
                OriginalData.Append(MyParent._lang.GetLangVal("PR", "NeinBestanden") & vbNewLine)
            End If
        Catch ex As Exception
            ' The method name is logged with the exception. Whatever was appended before the
            ' failure stays in the buffer.
            WriteError("Sub MakeNANOCHECK_Data", ex)
        Finally
            ' The local arrays are released whether or not an exception occurred.
            ExtMin1 = Nothing
            ExtMax1 = Nothing
            ExtMin2 = Nothing
            ExtMax2 = Nothing
            Tol1 = Nothing
            Tol2 = Nothing

            ExtMin1 = Nothing
            ExtMax1 = Nothing
            ExtMin2 = Nothing
            ExtMax2 = Nothing
            Tol1 = Nothing
            Tol2 = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Writes the signal statistics for the five wavelengths in WLS. Each wavelength gets a line
    ''' with the values labelled I0 and s and a percentage, an optional extra line for admins, and
    ''' three delta entries. IsAdmin adds only the StatExt lines and changes nothing else.
    ''' </summary>
    Private Sub MakeSignal_Data(ByVal IsAdmin As Boolean)
        Dim ext As String
        Try
            ' Unit text looked up once and used in every delta and StatExt entry, and also
            ' appended after the letter "m" in those entries.
            ext = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
            If OriginalData.Length > 0 Then OriginalData.Remove(0, OriginalData.Length)

            OriginalData.Append(Überschrift2 & vbNewLine)
            If MyParent._Printer.UseGUID Then OriginalData.Append("Document ID : " & Guid & vbNewLine)
            ' Fixed text printed on every report regardless of the data.
            OriginalData.Append("N = 50 ,  a = 95%" & vbNewLine)

            ' Wavelength 0: I0 comes from Ergebnis1(0) and s from Ergebnis1(2), printed in full
            ' with CI, followed by SN(0)(0) rounded to two decimals, e.g. 0.4567 becomes "0.46 %".
            OriginalData.Append(WLS(0) & " nm : I0 = " & Ergebnis1(0).ToString(CI) & " , s = " & Ergebnis1(2).ToString(CI) & " = " & Math.Round(SN(0)(0), 2).ToString(CI) & " %" & vbNewLine)
            ' Admin-only line with SN(0)(1) rounded to three decimals. Math.Round with default
            ' settings rounds exact halves to the even neighbour.
            If IsAdmin Then OriginalData.Append(MyParent._lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & Math.Round(SN(0)(1), 3).ToString(CI) & " " & ext & vbNewLine)

            ' dExt is indexed as dExt(level)(wavelength): level 0, 1 and 2 belong to the 0.5, 1.0
            ' and 2.0 labels. An exact zero is printed as "< 1 m" plus the unit instead of the
            ' number.
            If dExt(0)(0) = 0.0# Then
                OriginalData.Append("Delta < 1 m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append("Delta " & dExt(0)(0).ToString(CI) & " m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            End If

            ' Only the 0.5 level entry carries the "Delta" prefix. The 1.0 and 2.0 entries start
            ' with a space (zero) or directly with the number.
            If dExt(1)(0) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(1)(0).ToString(CI) & " m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            End If

            If dExt(2)(0) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(2)(0).ToString(CI) & " m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            End If

            ' Wavelength 1 uses Ergebnis2, SN(1) and the second index 1 of dExt. The remaining
            ' wavelengths repeat this pattern with Ergebnis3 to Ergebnis5 and indices 2 to 4.
            OriginalData.Append(WLS(1) & " nm : I0 = " & Ergebnis2(0).ToString(CI) & " , s = " & Ergebnis2(2).ToString(CI) & " = " & Math.Round(SN(1)(0), 2).ToString(CI) & " %" & vbNewLine)
            If IsAdmin Then OriginalData.Append(MyParent._lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & Math.Round(SN(1)(1), 3).ToString(CI) & " " & ext & vbNewLine)
            If dExt(0)(1) = 0.0# Then
                OriginalData.Append("Delta < 1 m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append("Delta " & dExt(0)(1).ToString(CI) & " m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            End If
            If dExt(1)(1) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(1)(1).ToString(CI) & " m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            End If
            If dExt(2)(1) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(2)(1).ToString(CI) & " m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            End If

            OriginalData.Append(WLS(2) & " nm : I0 = " & Ergebnis3(0).ToString(CI) & " , s = " & Ergebnis3(2).ToString(CI) & " = " & Math.Round(SN(2)(0), 2).ToString(CI) & " %" & vbNewLine)
            If IsAdmin Then OriginalData.Append(MyParent._lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & Math.Round(SN(2)(1), 3).ToString(CI) & " " & ext & vbNewLine)
            If dExt(0)(2) = 0.0# Then
                OriginalData.Append("Delta < 1 m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append("Delta " & dExt(0)(2).ToString(CI) & " m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            End If
            If dExt(1)(2) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(1)(2).ToString(CI) & " m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            End If
            If dExt(2)(2) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(2)(2).ToString(CI) & " m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            End If

            ' Wavelength 3 reads Ergebnis4 together with SN(3) and dExt(...)(3).
            OriginalData.Append(WLS(3) & " nm : I0 = " & Ergebnis4(0).ToString(CI) & " , s = " & Ergebnis4(2).ToString(CI) & " = " & Math.Round(SN(3)(0), 2).ToString(CI) & " %" & vbNewLine)
            If IsAdmin Then OriginalData.Append(MyParent._lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & Math.Round(SN(3)(1), 3).ToString(CI) & " " & ext & vbNewLine)
            If dExt(0)(3) = 0.0# Then
                OriginalData.Append("Delta < 1 m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append("Delta " & dExt(0)(3).ToString(CI) & " m" & ext & " (0.5 " & ext & ")" & vbNewLine)
            End If
            If dExt(1)(3) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(1)(3).ToString(CI) & " m" & ext & " (1.0 " & ext & ")" & vbNewLine)
            End If
            If dExt(2)(3) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            Else
                OriginalData.Append(dExt(2)(3).ToString(CI) & " m" & ext & " (2.0 " & ext & ")" & vbNewLine)
            End If

            ' The last wavelength reads Ergebnis5 and index 4 of SN and dExt, and its delta
            ' entries are laid out differently below.
            OriginalData.Append(WLS(4) & " nm : I0 = " & Ergebnis5(0).ToString(CI) & " , s = " & Ergebnis5(2).ToString(CI) & " = " & Math.Round(SN(4)(0), 2).ToString(CI) & " %" & vbNewLine)
            If IsAdmin Then OriginalData.Append(MyParent._lang.GetLangVal("frmEinstellungen", "StatExt") & " = " & Math.Round(SN(4)(1), 3).ToString(CI) & " " & ext & vbNewLine)
            ' Here the three delta entries share one line, separated by ", ", instead of taking a
            ' line each.
            If dExt(0)(4) = 0.0# Then
                OriginalData.Append("Delta < 1 m" & ext & " (0.5 " & ext & "), ")
            Else
                OriginalData.Append("Delta " & dExt(0)(4).ToString(CI) & " m" & ext & " (0.5 " & ext & "), ")
            End If
            If dExt(1)(4) = 0.0# Then
                OriginalData.Append(" < 1 m" & ext & " (1.0 " & ext & "), ")
            Else
                OriginalData.Append(dExt(1)(4).ToString(CI) & " m" & ext & " (1.0 " & ext & "), ")
            End If
            If dExt(2)(4) = 0.0# Then
                ' The final entry has no line break, so the report ends without a trailing
                ' newline.
                OriginalData.Append(" < 1 m" & ext & " (2.0 " & ext & ")")
            Else
                OriginalData.Append(dExt(2)(4).ToString(CI) & " m" & ext & " (2.0 " & ext & ")")
            End If
        Catch ex As Exception
            ' The log message includes the IsAdmin flag so a failure can be tied to the admin or
            ' normal layout. The buffer keeps whatever was appended before the failure.
            WriteError("Sub MakeSignal_Data, IsAdmin = " & IsAdmin.ToString(CI), ex)
        End Try
    End Sub
End Class
