' Reads raw reference and measurement values from the photometer through the parent form's _Com1
' connection, turns them into extinctions, checks them in Grid1 and builds a text protocol of the
' results. Sample reads go from GetSampleValue to GetDetektorValue, and CheckCuvette3 sets
' Abbrechen whenever the cuvette sensor reads below 10, so each read step tests Abbrechen and
' stops storing values once it is set. CalcExt relies on KorrekturF, which GetFactor sets from
' ZeroRawREF. SchalterRechnen sizes dESacc and calls Calculate, which runs CheckFields, then
' CalculateResult and CreateProtokoll. The grid holds one row block per parameter, and
' GetEmptyRowIndex, GetConnectedRows and FillSampleList all derive row positions from AnzahlProben
' and chkDoppel in the same way.
Imports System.Windows.Forms.DataGrid
Imports System.Globalization
Imports System.Math
Imports System.Threading
Imports System.Text


Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form


#Region "Methods"


    ''' <summary>
    ''' Stores one reference/measurement pair in the jagged arrays ProbeRawREF and ProbeRawMeas,
    ''' indexed [Probe][Parameter][Reaktion], so those three inner arrays must already exist at
    ''' these indices. The cuvette is checked once more after the read unless chkKennung is checked,
    ''' so a cuvette that is taken out during the read discards the pair and the arrays keep their
    ''' earlier content.
    ''' </summary>
    Private Sub GetSampleValue(ByVal Probe As Integer, ByVal Parameter As Integer, ByVal Reaktion As Integer)
        'Liest Rohwert für eine Proben- bzw. Reagenzblindwertmessung für eine Wellenlänge ein.
        'Die einzelnen Rohwerte werden in einem 3Dim Array gespeichert.

        Dim tmp() As Integer = Nothing

        Try
            If Abbrechen Then Exit Sub

            tmp = GetDetektorValue(False)

            If chkKennung.Checked = False Then CheckCuvette3()

            ' GetDetektorValue returns -99 for channels it did not read after an abort; this test
            ' keeps those markers out of the raw arrays.
            If Abbrechen = False Then
                ProbeRawREF(Probe)(Parameter)(Reaktion) = tmp(0)
                ProbeRawMeas(Probe)(Parameter)(Reaktion) = tmp(1)
            End If

        Catch ex As Exception
            WriteError("Sub GetSampleValue, Probe = " & Probe.ToString(CI) & ", Parameter = " & _
            Parameter.ToString(CI) & ", Reaktion = " & Reaktion.ToString(CI), ex)
        Finally
            tmp = Nothing
            tmp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Works like the overload above but writes the pair into the shared tmpVal array, which must
    ''' hold at least two elements, instead of the per-sample arrays.
    ''' </summary>
    Private Sub GetSampleValue()
        Dim tmp() As Integer = Nothing

        Try
            If Abbrechen Then Exit Sub
            tmp = GetDetektorValue(False)
            If chkKennung.Checked = False Then CheckCuvette3()
            If Abbrechen = False Then
                tmpVal(0) = tmp(0)
                tmpVal(1) = tmp(1)
            End If

        Catch ex As Exception
            WriteError("Sub GetSampleValue", ex)
        Finally
            tmp = Nothing
            tmp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns {reference, measurement}. Both start at -99, so an early return on Abbrechen yields
    ''' -99 for each channel not yet read. With IsZero True the cuvette checks are skipped, so a
    ''' reading can be taken without the cuvette condition. Each channel is read up to three times
    ''' until it is positive. A value that is still not positive becomes 1 and sets OutOfRange. For
    ''' example, three reads of 0 give 1 with OutOfRange True.
    ''' </summary>
    Private Function GetDetektorValue(ByVal IsZero As Boolean) As Integer()
        Dim RetVal(1) As Integer                    'Array for Return Values
        Dim Counter As Integer                      'StepCounter
        RetVal(0) = -99
        RetVal(1) = -99
        Try
            If IsZero = False Then
                If chkKennung.Checked = False Then
                    CheckCuvette3()
                End If

                If Abbrechen Then Return RetVal
            End If

            ' The progress bar wraps to 0 at its maximum, because setting Value above Maximum
            ' would throw.
            If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                MyParent.ToolStripProgressBar1.Value += 1
            Else
                MyParent.ToolStripProgressBar1.Value = 0
            End If

            Counter = 0
            Do 'Nullwert holen
                RetVal(0) = MyParent._Com1.GetNewRefRawValue
                ' Counter is 1, 2 and 3 after the attempts, and the loop stops once it exceeds 2,
                ' so at most three reads are made.
                Counter += 1
            Loop Until RetVal(0) > 0 Or Counter > 2

            ' Clamping to 1 keeps CalcExt from dividing by zero or taking the log of a
            ' non-positive ratio.
            If RetVal(0) < 1 Then
                RetVal(0) = 1
                MyParent._Geraet.OutOfRange = True
            End If

            ' The cuvette is checked again between the two reads, so removing it after the
            ' reference read aborts the run before the measurement read.
            If IsZero = False Then
                If chkKennung.Checked = False Then CheckCuvette3()
                If Abbrechen Then Return RetVal
            End If

            Counter = 0
            Do 'Probenwert holen
                RetVal(1) = MyParent._Com1.GetNewMeasRawValue
                Counter += 1
            Loop Until RetVal(1) > 0 Or Counter > 2

            If RetVal(1) < 1 Then
                RetVal(1) = 1
                MyParent._Geraet.OutOfRange = True
            End If

        Catch ex As Exception
            ' Setting Abbrechen on any exception makes every later read and calculation step
            ' return early.
            Abbrechen = True
            WriteError("Sub GetDetektorValue, IsZero = " & IsZero.ToString, ex)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Computes E = log10(RawNull / (RawSample * KorrekturF)), rounded to three decimals and capped
    ''' at 3.5 with OutOfRange set. For example, RawNull 10000, RawSample 100 and KorrekturF 1 give
    ''' log10(100) = 2.000. RawSample 1 gives 4, which is capped to 3.5. It returns -99.0 after an
    ''' abort or an exception.
    ''' </summary>
    Private Function CalcExt(ByVal RawNull As Integer, ByVal RawSample As Integer) As Double
        Try
            If Abbrechen Then Return -99.0

            Dim N As Double = RawSample * KorrekturF            'FaktorRohwert * korrekturF = korrigierter RohwertProbe
            Dim E As Double = Round((Log10((RawNull / N))), 3)                   'Extinktion
            If E > 3.5 Then E = 3.5 : MyParent._Geraet.OutOfRange = True
            Return E
        Catch ex As Exception
            WriteError("Sub CalcZeroResult, RawNull = " & RawNull.ToString(CI) & _
            ", RawSample = " & RawSample.ToString(CI), ex)

            Return -99.0
        End Try
    End Function

    ''' <summary>
    ''' Sets KorrekturF = ZeroRawREF / W1, so it has to run before CalcExt uses the factor. For
    ''' example, ZeroRawREF 5000 and W1 4000 give 1.25. A W1 of 0 or an exception leaves the factor
    ''' at 1.0, so raw samples stay uncorrected.
    ''' </summary>
    Private Sub GetFactor(ByVal W1 As Integer)
        Try
            If W1 = 0 Then KorrekturF = 1.0 : Exit Sub
            KorrekturF = ZeroRawREF / W1
        Catch ex As Exception
            WriteError("Sub GetFactor, W1 = " & W1.ToString(CI), ex)
            KorrekturF = 1.0
        End Try
    End Sub

    ''' <summary>
    ''' Moves the photometer to Wellenlänge and keeps its reply in Eingang. A reply of "EMPTY" or a
    ''' false _Com1.Status shows a localized error box and returns False, as does any exception.
    ''' Callers should stop measuring on False.
    ''' </summary>
    Private Function GoToWavelength() As Boolean
        Dim temps As String = String.Empty
        Try
            Eingang = MyParent._Com1.GoToW(Wellenlänge, True, True)   'empty string takes value response of photometer 
            If Eingang = "EMPTY" Then
                temps = MyParent._lang.GetLangVal("frmUVIS", "MessageBox NoData")
                MessageBox.Show(temps, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            If MyParent._Com1.Status = False Then
                temps = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(temps, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        Catch ex As Exception
            WriteError("Sub GoToWavelength", ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds the protocol text in two tables. The first has header data and, per sample row, grid
    ''' columns 1 to 4 plus a status code and the standard flag. The second has column 1 and columns
    ''' 5 to Count-8. Rows whose column 1 is blank are separator rows. They are skipped in the first
    ''' table but produce empty lines in the second. The result goes to LastProtokoll, and with
    ''' Force it is also appended to the running Protokoll.
    ''' </summary>
    Private Sub CreateProtokoll(ByVal Force As Boolean)
        LastProtokoll = String.Empty
        Dim SB1 As New StringBuilder(10000)
        Dim AddSpace As Integer
        Dim temps As String
        Dim temps1 As String

        Try
            SB1.Append(MyParent._lang.GetLangVal("General", "Enzyme") & vbNewLine & vbNewLine)

            SB1.Append(MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name & vbNewLine)
            SB1.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbNewLine)
            SB1.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & vbNewLine)

            SB1.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & ",  ")
            SB1.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & TimeString & vbNewLine)

            ' An empty or "0" first cuvette is printed as "-" instead of a millimetre value.
            If FirstCuvette = String.Empty Or FirstCuvette = "0" Then
                SB1.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & "- ,  ")
            Else
                SB1.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm,  ")
            End If

            ' SelectedIndex is zero-based, so adding 1 prints the selected count, for example
            ' index 2 prints 3.
            SB1.Append(MyParent._lang.GetLangVal("frmMethodCenter", "lblB3") & " " & (lstAnzahl.SelectedIndex + 1).ToString(CI) & vbNewLine)

            SB1.Append(MyParent._lang.GetLangVal("General", "ProbenBez") & " ")
            SB1.Append(txtInfo.Text & vbNewLine)

            If chkLuft.Checked = True Then
                SB1.Append(MyParent._lang.GetLangVal("frmScandaten", "chkLuft"))
            Else
                SB1.Append(MyParent._lang.GetLangVal("PrintSM", "Blind1"))
            End If

            If chkManuell.Checked Then
                SB1.Append(", " & MyParent._lang.GetLangVal("frmEnzyme", "manuell"))
            Else
                SB1.Append(", " & MyParent._lang.GetLangVal("frmEnzyme", "auto"))
            End If
            SB1.Append(vbNewLine)
            SB1.Append(vbNewLine)

            SB1.Append("Test : " & lstTest.Text & vbNewLine)
            SB1.Append(MyParent._lang.GetLangVal("frmEnzyme", "Bestellnummer") & " : " & Bestellnummer & ", ")
            SB1.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : " & Label10.Text & ", ")
            If lblF1.Text <> String.Empty Then SB1.Append(MyParent._lang.GetLangVal("General", "Faktor") & " 1 : " & lblF1.Text)
            ' Factors 2 and 3 are printed only when their label text reads as a number greater
            ' than zero under Val.
            If lblF2.Text <> String.Empty And Val(lblF2.Text) > 0 Then SB1.Append(", " & MyParent._lang.GetLangVal("General", "Faktor") & " 2 : " & lblF2.Text)
            If lblF3.Text <> String.Empty And Val(lblF3.Text) > 0 Then SB1.Append(", " & MyParent._lang.GetLangVal("General", "Faktor") & " 3 : " & lblF3.Text)

            SB1.Append(vbNewLine & vbNewLine)

            Dim header1 As String = String.Empty
            AddSpace = 0
            ' Column 1 gets two extra tabs in the header because sample names in that column are
            ' usually longer than the other values.
            For J As Integer = 1 To 4
                header1 += Grid1.Columns(J).HeaderText.Trim
                header1 += ControlChars.Tab
                If J = 1 Then
                    header1 += ControlChars.Tab & ControlChars.Tab
                End If
            Next

            temps = MyParent._lang.GetLangVal("frmProbenwechsler", "Status")
            header1 += temps & ControlChars.Tab
            temps = MyParent._lang.GetLangVal("frmBier", "Standard")
            SB1.Append(header1 & temps & vbNewLine)
            header1 = String.Empty

            'Rohwerte für jede Probe oder Standard
            For I As Integer = 0 To Grid1.Rows.Count - 1
                If Grid1.Rows(I).Cells(1).Value.ToString.Trim <> String.Empty Then
                    For j As Integer = 1 To 4
                        AddSpace = Grid1.Rows(I).Cells(j).Value.ToString.Trim.Length
                        header1 += Grid1.Rows(I).Cells(j).Value.ToString.Trim
                        header1 += ControlChars.Tab
                        ' Names shorter than 17 characters get one extra tab, so they line up with
                        ' the tripled tab after the first header.
                        If j = 1 AndAlso AddSpace < 17 Then
                            header1 += ControlChars.Tab
                        End If
                    Next

                    'Status hinzufügen
                    Select Case Status(I)
                        ' Status codes print as follows: 0 prints "OK", 8 prints ">", 7 and 9
                        ' print "ERR", and 1 to 6 print "<". Any other code adds no status field,
                        ' which shifts the standard flag one column left.
                        Case 0
                            header1 += ControlChars.Tab & "OK"
                        Case 6
                            header1 += ControlChars.Tab & "<"
                        Case 8
                            header1 += ControlChars.Tab & ">"
                        Case 7
                            header1 += ControlChars.Tab & "ERR"
                        Case 9
                            header1 += ControlChars.Tab & "ERR"

                        Case 3
                            header1 += ControlChars.Tab & "<"
                        Case 4
                            header1 += ControlChars.Tab & "<"
                        Case 5
                            header1 += ControlChars.Tab & "<"
                        Case 1
                            header1 += ControlChars.Tab & "<"
                        Case 2
                            header1 += ControlChars.Tab & "<"
                    End Select

                    ' Status and dtMessErgebnis are indexed by the same grid row I, so both need
                    ' at least as many entries as Grid1 has rows.
                    If CBool(dtMessErgebnis.Rows(I).Item("IsStandard")) Then
                        header1 += ControlChars.Tab & "True"
                    Else
                        header1 += ControlChars.Tab & "False"
                    End If


                Else
                    header1 = String.Empty
                End If
                If header1 <> String.Empty Then SB1.Append(header1 & vbNewLine)
                header1 = String.Empty
            Next I

            SB1.Append(vbNewLine & vbNewLine)
            header1 = String.Empty
            ' The last eight grid columns are left out of the results table. For example, with 14
            ' columns J runs from 1 to 6, and after skipping 2 to 4 the table shows columns 1, 5
            ' and 6.
            Dim Ende As Integer = Grid1.Columns.Count - 8

            For J As Integer = 1 To Ende
                ' Columns 2 to 4 already appear in the raw value table, so they are skipped here.
                If J < 2 Or J > 4 Then
                    header1 += Grid1.Columns(J).HeaderText.Trim
                    header1 += ControlChars.Tab
                    If J = 1 Then
                        header1 += ControlChars.Tab & ControlChars.Tab
                    End If
                End If
            Next

            SB1.Append(header1 & vbNewLine)
            header1 = String.Empty
            temps1 = String.Empty
            'Counts the number of occurencies
            For I As Integer = 0 To Grid1.Rows.Count - 1
                If Grid1.Rows(I).Cells(1).Value.ToString.Trim <> String.Empty Then
                    For J As Integer = 1 To Ende
                        If J < 2 Or J > 4 Then
                            temps1 = String.Empty
                            AddSpace = Grid1.Rows(I).Cells(J).Value.ToString.Trim.Length
                            header1 += Grid1.Rows(I).Cells(J).Value.ToString.Trim
                            header1 += ControlChars.Tab
                            header1 += temps1
                        End If
                    Next
                Else
                    header1 = String.Empty
                End If
                SB1.Append(header1 & vbNewLine)
                header1 = String.Empty
                ' LastProtokoll is set inside the row loop, so it only receives the text when the
                ' grid has at least one row. The last pass holds the complete text.
                LastProtokoll = SB1.ToString
            Next

            If Force = True Then Protokoll += LastProtokoll.ToString

        Catch ex As Exception
            WriteError("Sub CreateProtokoll, Force = " & Force.ToString, ex)
        Finally
            ' Clearing the builder in Finally happens after LastProtokoll has been copied out, so
            ' the protocol text is not affected.
            SB1.Remove(0, SB1.Length)
            SB1 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks every non-blank grid row and stops at the first value outside 0.002 to 3.5 in column
    ''' 5 or 6 when visible, or in column 7 under the rules below. A DBNull cell counts as 0.002 and
    ''' passes. CellErr(0) and CellErr(1) hold the row and column of the last cell checked, so after
    ''' a False result they point to the failing cell for Calculate. They stay -99 if no row was
    ''' checked.
    ''' </summary>
    Private Function CheckFields() As Boolean
        Dim retVal As Boolean = True        'Returnwert
        Dim value As Double = 0             'Enthält float-Wert eines Tabellenfeldes
        Dim maxRow As Integer = 0           'Anzahl der Tabellenreihen (Anzahl der Proben)
        Dim Row As Integer = 0              'Rownficker für Schleife

        CellErr(0) = -99
        CellErr(1) = -99

        maxRow = AnzahlProben
        ' With duplicates the first block ends at 2 * AnzahlProben + 1. For example, 5 samples
        ' give 11. Under Formel 6, column 7 is checked only in rows after this one.
        If chkDoppel.Checked = True Then maxRow = 2 * maxRow + 1 'If double sample check log / conc column for Standard0
        Try
            For Row = 0 To Grid1.Rows.Count - 1
                If Grid1.Rows(Row).Cells(1).Value.ToString.Trim <> String.Empty Then
                    CellErr(0) = Row

                    If Grid1.Columns(5).Visible = True Then   'Check E1(log1) Value
                        CellErr(1) = 5
                        If Grid1.Rows(Row).Cells(5).Value Is DBNull.Value Then
                            value = 0.002
                        Else
                            value = Val(Grid1.Rows(Row).Cells(5).Value)
                        End If
                        ' Val reads only the leading number, so non-numeric text yields 0 and
                        ' fails the range.
                        If value < 0.002 Or value > 3.5 Then retVal = False : Exit For
                    End If

                    If Grid1.Columns(6).Visible = True Then   'Check E2(log2) Value
                        CellErr(1) = 6
                        If Grid1.Rows(Row).Cells(6).Value Is DBNull.Value Then
                            value = 0.002
                        Else
                            value = Val(Grid1.Rows(Row).Cells(6).Value)
                        End If
                        If value < 0.002 Or value > 3.5 Then retVal = False : Exit For
                    End If

                    ' With Formel 6, column 7 is checked only past maxRow and whether or not it is
                    ' visible. With other formulas it is checked in every row while visible.
                    If Formel = 6 Then
                        CellErr(1) = 7
                        If Row > maxRow Then
                            If Grid1.Rows(Row).Cells(7).Value Is DBNull.Value Then
                                value = 0.002
                            Else
                                value = Val(Grid1.Rows(Row).Cells(7).Value)
                            End If
                            If value < 0.002 Or value > 3.5 Then retVal = False : Exit For
                        End If

                    ElseIf Grid1.Columns(7).Visible = True Then
                        CellErr(1) = 7
                        If Grid1.Rows(Row).Cells(7).Value Is DBNull.Value Then
                            value = 0.002
                        Else
                            value = Val(Grid1.Rows(Row).Cells(7).Value)
                        End If
                        If value < 0.002 Or value > 3.5 Then retVal = False : Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            WriteError("Function CheckFields", ex)
            Return False
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the index of the blank row that opens parameter block 0, 1 or 2. Each block spans
    ''' AnzahlProben + 2 rows for single samples and 2 * AnzahlProben + 3 rows for duplicates. For
    ''' example, 4 samples give 0, 6 and 12 single, and 0, 11 and 22 duplicate. Any other parameter
    ''' gives 0.
    ''' </summary>
    Private Function GetEmptyRowIndex(ByVal Parameter As Integer) As Integer
        Select Case Parameter
            Case 0
                Return 0
            Case 1
                If chkDoppel.Checked = True Then
                    Return (2 * AnzahlProben + 3)
                Else
                    Return (AnzahlProben + 2)
                End If
            Case 2
                If chkDoppel.Checked = True Then
                    Return (4 * AnzahlProben + 6)
                Else
                    Return (2 * AnzahlProben + 4)
                End If
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Works as a one-shot timeout: it sets StopWait and disables the timer, so a wait loop that
    ''' polls StopWait ends after one interval.
    ''' </summary>
    Private Sub Uhr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Uhr.Tick
        'Ends the Loop after a specified time
        Try
            StopWait = True
            Uhr.Enabled = False
        Catch ex As Exception
            WriteError("Sub Uhr_Tick", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Formats a number of seconds as mm:ss. For example, 125 gives Fix(2.08) = 2 minutes and 125 -
    ''' 120 = 5 seconds, which is "02:05". Minute counts above 99 print with more digits.
    ''' </summary>
    Private Shared Function Get_Time_String(ByVal I As Integer) As String
        'Stellt die Wartezeit als String(mm:ss) dar
        Dim Min As Integer
        Dim Sec As Integer
        Min = Fix(I / 60)            'Minuten
        Sec = I - (60 * Min)         'Sekunden
        Get_Time_String = Format(Min, "00") & ":" & Format(Sec, "00") 'mm:ss
    End Function

    ''' <summary>
    ''' When the sensor reports one of the listed codes, it plays a warning sound, shows the
    ''' localized message in lblMessung and calls WaitForCuvette, clearing the label once that call
    ''' returns. Any other code leaves the form unchanged.
    ''' </summary>
    Private Sub CheckCuvette()
        Try
            ' Does nothing when no connection object exists.
            If Not (MyParent._Com1 Is Nothing) Then
                Dim Sensor As String = MyParent._Com1.GetCuvette       '10mm cuvette has been forgotten
                If (Sensor = "10") Or (Sensor = "14") Or (Sensor = "20") Or (Sensor = "40") Or (Sensor = "50") Then
                    System.Media.SystemSounds.Hand.Play()
                    Sensor = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                    lblMessung.Text = Sensor
                    Sensor = MyParent._Com1.WaitForCuvette(True, False)
                    lblMessung.Text = String.Empty
                End If
            End If
        Catch ex As Exception
            WriteError("Sub CheckCuvette", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the sensor reply is exactly "10", and False for any other reply or an
    ''' exception.
    ''' </summary>
    Private Function CheckCuvette2() As Boolean
        Dim RetVal As Boolean = False                                       'RückgabeVariable des Sensors

        Try
            Dim Sensor As String = MyParent._Com1.GetCuvette                                'ermittelt den Küvettenpfad
            If Sensor = "10" Then RetVal = True
        Catch ex As Exception
            WriteError("Function CheckCuvette2", ex)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Val turns an empty or non-numeric reply into 0, so such a reply also sets Abbrechen. The
    ''' flag is only set here, never cleared.
    ''' </summary>
    Private Sub CheckCuvette3()
        'If cuvette position is below 10, set Abbrechen = True
        Try
            Dim Sensor As String = MyParent._Com1.GetCuvette       'ermittelt den Küvettenpfad
            If Val(Sensor) < 10 Then Abbrechen = True
        Catch ex As Exception
            WriteError("Sub CheckCuvette3", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same below-10 test as CheckCuvette3 but returns the result instead of setting
    ''' Abbrechen. An exception returns False, so a failed query reports the holder as in order.
    ''' </summary>
    Private Function CheckCuvette4() As Boolean
        'Diese Methode wird verwendet um ein Signal abzugeben falls der Probenhalter nicht
        'richtig eingelegt ist.
        'RetVal=True  => Probenwechsler nicht o.K.
        'RetVal=False => Probenwechsler o.K.

        Try
            Dim Sensor As String = MyParent._Com1.GetCuvette       'ermittelt den Küvettenpfad

            If Val(Sensor) < 10 Then Return True
            Return False

        Catch ex As Exception
            WriteError("Function CheckCuvette4", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets every Status entry to 0, which CreateProtokoll prints as "OK".
    ''' </summary>
    Private Sub InitializeStatus()
        'Sets Status(J)=0
        Dim J As Integer

        For J = 0 To Status.GetUpperBound(0)
            Status(J) = 0
        Next J
    End Sub

    ''' <summary>
    ''' For a row in the first parameter block, returns {block step, same row in block 2, same row
    ''' in block 3}, with -99 where no such row exists. The offsets match GetEmptyRowIndex. For
    ''' example, 4 single samples with 3 parameters and row 3 give {1, 9, 15}. Rows past the first
    ''' block, or a single parameter, return all -99.
    ''' </summary>
    Private Function GetConnectedRows(ByVal row As Integer) As Integer()
        Dim tmp(2) As Integer
        tmp(0) = -99
        tmp(1) = -99
        tmp(2) = -99
        'Returns an Array of row numbers which are connected to each other
        'row enthält den Fehlerindex. Y = Anzahl Probenreihen
        '[Parameter][Probe]
        Try
            If chkDoppel.Checked Then
                ' The first block ends at row 2 * AnzahlProben + 1 for duplicates and at
                ' AnzahlProben for single samples, because row 0 is its blank row.
                If row <= ((2 * AnzahlProben) + 1) Then
                Else
                    Return tmp
                End If
            Else
                If row <= AnzahlProben Then
                Else
                    Return tmp
                End If
            End If

            ' A parameter count other than 2 or 3 returns the -99 defaults.
            Select Case AnzahlParameter
                Case 1
                    Return tmp
                Case 2
                    If chkDoppel.Checked Then
                        tmp(0) = 2
                        tmp(1) = 2 * AnzahlProben + 3 + row 'Set index to first parameter (1. Leerzeile) A = 0 (Lst start at 0)
                    Else
                        tmp(0) = 1
                        tmp(1) = AnzahlProben + 2 + row 'Set index to first parameter (1. Leerzeile) A = 0 (Lst start at 0)
                    End If

                Case 3
                    If chkDoppel.Checked = True Then
                        tmp(0) = 2
                        tmp(1) = 2 * AnzahlProben + 3 + row 'Set index to first parameter (1. Leerzeile) A = 0 (Lst start at 0)
                        tmp(2) = 4 * AnzahlProben + 6 + row 'Set index to second parameter (2. Leerzeile) A = 0 (Lst start at 0)
                    Else
                        tmp(0) = 1
                        tmp(1) = AnzahlProben + 2 + row 'Set index to first parameter (1. Leerzeile) A = 0 (Lst start at 0)
                        tmp(2) = 2 * AnzahlProben + 4 + row
                    End If

            End Select
        Catch ex As Exception
            WriteError("Function GetConnectedRows, Row = " & row.ToString(CI), ex)
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' When CheckFields passes, it computes results, appends the protocol, enables print, copy and
    ''' export, and marks the results as not saved and not printed. On failure it selects the
    ''' reported cell, but only if a column was recorded in CellErr(1).
    ''' </summary>
    Private Sub Calculate()

        Try
            If CheckFields() Then
                CalculateResult(-99)

                CreateProtokoll(True)

                IsCalculated = True
                cmdPrint.Enabled = True
                cmdCopy.Enabled = True
                MyParent.CheckOfficeButton(cmdExcel, True)
                MyParent.CheckOfficeButton(cmdOpenOffice, False)
                IsSaved = False
                IsPrinted = False
                Exit Sub
            ElseIf CellErr(1) > 0 Then
                Grid1.Rows(CellErr(0)).Cells(CellErr(1)).Selected = True
            End If

        Catch ex As Exception
            WriteError("Sub Calculate", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds sample names from Grid1 to colSamples, keyed by their row index as text. Collection.Add
    ''' throws on an existing key, and the empty Catch swallows it, so repeated calls keep the first
    ''' entry. The single layout is used when chkDoppel.Checked equals Test, with blocks of
    ''' AnzahlProben + 2 rows and samples in rows 1 to AnzahlProben.
    ''' </summary>
    Private Sub FillSampleList(ByVal Test As Boolean)
        Dim K As Integer            'Loop für Proben
        Dim J As Integer            'Loop für Parameter
        Dim N As Integer            '
        Dim temp As String

        Try
            N = 0

            If chkDoppel.Checked = Test Then
                For J = 0 To AnzahlParameter - 1
                    N = J * (AnzahlProben + 2)
                    For K = 1 To AnzahlProben
                        Try
                            colSamples.Add(Grid1.Rows(N + K).Cells(1).Value, CStr(N + K))
                        Catch ex As Exception
                        End Try
                    Next K
                Next J
            Else
                For J = 0 To AnzahlParameter - 1
                    ' In the other layout each block spans 2 * AnzahlProben + 3 rows, and only
                    ' every second row (2, 4, ...) is taken, giving one name per pair.
                    N = J * ((2 * AnzahlProben) + 3)
                    For K = 2 To (2 * AnzahlProben) Step 2
                        Try
                            temp = Grid1.Rows(N + K).Cells(1).Value.ToString
                            ' Strips a trailing " A" or " B", so "Milk A" becomes "Milk". Names
                            ' shorter than two characters make Substring throw and are skipped by
                            ' the Catch.
                            If temp.Substring(temp.Length - 2) = " A" Or temp.Substring(temp.Length - 2) = " B" Then temp = temp.Substring(0, temp.Length - 2)
                            colSamples.Add(temp, CStr(N + K))
                        Catch ex As Exception
                        End Try
                    Next K
                Next J
            End If

        Catch ex As Exception
            WriteError("Sub FillSampleList, Test = " & Test.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exits without calculating in any of these cases: the grid is empty, E1 in the first row is
    ''' blank, an automatic non-simulated run is not yet saved, or txtInfo is empty. An empty
    ''' txtInfo also sounds a warning and focuses the box. Otherwise it sizes dESacc and calls
    ''' Calculate. Quelle is used only in the error message.
    ''' </summary>
    Private Overloads Sub SchalterRechnen(ByVal Quelle As String)
        Dim K As Integer

        Try
            If Grid1.Rows.Count < 1 Then Exit Sub
            If Grid1.Rows(0).Cells("E1").Value.ToString.Trim = String.Empty Then
                Exit Sub
            End If

            If chkManuell.Checked = False AndAlso Not IsSimulation Then
                If Not CheckIfSaved() Then Exit Sub
            End If

            If txtInfo.Text.Trim = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                txtInfo.Focus()
                Exit Sub
            End If

            If chkDoppel.Checked = True Then
                ' dESacc is jagged, with one two-element array per entry. For example, 3 samples
                ' in duplicate give 6 entries with indices 0 and 1. Ende becomes 1 for duplicates
                ' and 0 otherwise.
                ReDim dESacc(2 * AnzahlProben - 1)
                For K = 0 To 2 * AnzahlProben - 1
                    ReDim dESacc(K)(1)
                Next K
                Ende = 1
            Else
                ReDim dESacc(AnzahlProben - 1)
                For K = 0 To AnzahlProben - 1
                    ReDim dESacc(K)(1)
                Next K
                Ende = 0
            End If

            dESacc.Initialize()
            Calculate()
        Catch ex As Exception
            WriteError("Sub SchalterRechnen, Quelle = " & Quelle, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a test index to a localized note: 8, 22, and 17, 27 or 29 each have their own text, and
    ''' any other index or an exception returns "---".
    ''' </summary>
    Private Function GetMonohydratText(ByVal Index As Integer) As String
        Try
            Select Case Index
                Case 8
                    Return MyParent._lang.GetLangVal("frmEnzyme", "Ascorbat")
                Case 17, 27, 29
                    Return MyParent._lang.GetLangVal("frmEnzyme", "Monohydrat")
                Case 22
                    Return MyParent._lang.GetLangVal("frmEnzyme", "NaGlutamat")
                Case Else
                    Return "---"
            End Select
        Catch ex As Exception
            WriteError("Function GetMonohydratText, Index = " & Index.ToString(CI), ex)
            Return "---"
        End Try
    End Function

#End Region

End Class
