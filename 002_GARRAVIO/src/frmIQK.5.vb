' Handles the measurement-series grid of frmIQK. It formats numeric cells with a per-method number
' of decimals and appends new series rows to GTable. It loads a selected grid row into the form's
' fields and labels, looking up method data in the method table or the special-methods table. It
' computes mean and sample standard deviation over tTable and derives a target value and
' tolerance. It also filters the grid by operator or location. Get_Sollwert, CheckDigits and
' FillTestLists each overwrite dv_MN_Teste.RowFilter, so code that reads that view cannot rely on
' a filter set by an earlier call.
Imports GARRAVIO.clsMain
Imports SpreadsheetML.clsSpreadsheetML

Partial Friend Class frmIQK
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only columns 4 and 7 are reformatted. The decimal count comes from the row's XMLNames(12)
    ''' cell. If that cell is missing, the local Stellen keeps its start value of 1. This local is
    ''' separate from the form-level Stellen that FindTestData sets. The cell value is replaced by
    ''' the formatted string, so the displayed text no longer carries the raw number.
    ''' </summary>
    Private Sub DataGridView_FormatCellValue(ByRef e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Try
            Dim Stellen As Integer = 1
            Dim Format As String = "###0.0"
            With Grid1
                If e.ColumnIndex = 4 Or e.ColumnIndex = 7 Then
                    If .Rows(e.RowIndex).Cells(XMLNames(12)) IsNot Nothing Then
                        Stellen = CInt(.Rows(e.RowIndex).Cells(XMLNames(12)).Value)
                        Dim MethodenNr As String = Grid1.Rows(e.RowIndex).Cells(XMLNames(0)).Value.ToString
                        ' Wenn keine Stellenzahl in der XML enhalten ist machen wir einen Versuch diese aus der Tabelle auszulesen
                        If Stellen = 0 AndAlso CheckDigits(MethodenNr, Stellen) Then
                            ' Writing the found count back into the row means later formatting
                            ' passes on this row read a nonzero value and skip the table lookup.
                            Grid1.Rows(e.RowIndex).Cells(XMLNames(12)).Value = Stellen
                        End If
                    End If
                    Format = GetCellFormat(Stellen)
                    e.CellStyle.Format = Format
                    e.Value = Strings.Format(e.Value, Format)
                End If
            End With
        Catch ex As Exception
            WriteError("Sub DataGridView_FormatCellValue", ex)
        End Try
    End Sub

    Private Sub Grid1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles Grid1.CellFormatting
        ' All cell formatting is delegated so the logic can be called with just the event
        ' arguments.
        DataGridView_FormatCellValue(e)
    End Sub

    ''' <summary>
    ''' Method number, method name, date and operator are taken from form-level fields, not
    ''' parameters, so FillWindow or similar code must have set them first. The row joins GTable
    ''' only after every column is set. An exception on any item is logged and no row is added.
    ''' </summary>
    Private Sub CreateGRow(ByVal M As Double, ByVal S As Double, ByVal D As Double, ByVal NR As String, ByVal L1 As String, ByVal L2 As String, ByVal Ort As String, ByVal Bemerkung As String, ByVal NTU As Integer, ByVal SetNTU As Integer, ByVal Zeit As String, ByVal Zähler As Integer, ByVal deleted As Boolean)
        'Diese Funktion legt eine neue MDI-Serie in Grid1 an
        Dim aRow As System.Data.DataRow = GTable.NewRow()
        Try
            With aRow
                .Item(XMLNames(0)) = Methodennummer
                .Item(XMLNames(1)) = Methodenname

                ' In IQK mode the location column holds the literal text "IQK", and the Ort
                ' argument is ignored.
                If IsIQK Then
                    .Item(XMLNames(2)) = "IQK"
                Else
                    .Item(XMLNames(2)) = Ort
                End If
                .Item(XMLNames(3)) = Datum
                .Item(XMLNames(6)) = M
                .Item(XMLNames(10)) = Anwender
                .Item(XMLNames(11)) = NR
                .Item(XMLNames(14)) = S
                .Item(XMLNames(15)) = D
                .Item(XMLNames(16)) = L1
                .Item(XMLNames(17)) = L2
                .Item(XMLNames(8)) = Bemerkung

                .Item(XMLNames(22)) = NTU
                .Item(XMLNames(23)) = SetNTU
                .Item(XMLNames(4)) = Zeit
                .Item(XMLNames(5)) = Zähler

                ' The two flag columns are always set to opposite values. The operator and
                ' location filters require XMLNames(13) = True, so rows marked as deleted do not
                ' appear in those lists.
                If deleted Then
                    .Item(XMLNames(13)) = False
                    .Item(XMLNames(21)) = True
                Else
                    .Item(XMLNames(13)) = True
                    .Item(XMLNames(21)) = False

                End If

            End With
            GTable.Rows.Add(aRow)
        Catch ex As Exception
            WriteError("Sub CreateGRow", ex)
        Finally
            aRow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies one grid row into form state and labels. First it checks the required cells for
    ''' DBNull. The checks run in a fixed order and each match overwrites NullPosition, so only the
    ''' last null cell found is reported. For example, if both cells 0 and 1 are null, NullPosition
    ''' ends as 80 ("Name"). If any required cell is null, nothing is loaded and the form keeps its
    ''' earlier values.
    ''' </summary>
    Private Sub FillWindow(ByRef row As DataGridViewRow)
        'Füllt die Oberfläche mit Infos aus der Datentabelle
        Try
            ' -99 means that no required cell was null.
            Dim NullPosition As Integer = -99
            If row Is Nothing Then
                Exit Sub
            End If
            If IsIQK Then
                ' Cells 10, 9 and 7 are required only in IQK mode.
                If row.Cells(10).Value Is System.DBNull.Value Then NullPosition = 10
                If row.Cells(9).Value Is System.DBNull.Value Then NullPosition = 20
                If row.Cells(7).Value Is System.DBNull.Value Then NullPosition = 30
            End If
            If row.Cells(6).Value Is System.DBNull.Value Then NullPosition = 40
            If row.Cells(5).Value Is System.DBNull.Value Then NullPosition = 50
            If row.Cells(4).Value Is System.DBNull.Value Then NullPosition = 60
            If row.Cells(0).Value Is System.DBNull.Value Then NullPosition = 70
            If row.Cells(1).Value Is System.DBNull.Value Then NullPosition = 80
            If NullPosition < 0 Then
                Methodennummer = row.Cells(0).Value.ToString.Trim
                Methodenname = row.Cells(1).Value.ToString.Trim

                ' Val turns blank or non-numeric text into 0, which then triggers the lookup in
                ' CheckDigits. A found count is written back into cell 16.
                MethodenDigits = CInt(Val(row.Cells(16).Value.ToString.Trim))
                If MethodenDigits = 0 AndAlso CheckDigits(Methodennummer, MethodenDigits) Then
                    row.Cells(16).Value = MethodenDigits
                End If
                lbltxtMethode.Text = Methodenname & " - " & Methodennummer
                If row.Cells(3).Value Is System.DBNull.Value Then
                    Datum = String.Empty
                Else
                    Datum = row.Cells(3).Value.ToString.Trim
                End If


                Messwert = CSng(row.Cells(4).Value)
                Anwender = row.Cells(5).Value.ToString.Trim

                SelectedAnwender = Anwender
                Seriennummer = row.Cells(6).Value.ToString.Trim
                ' Null cells 7 and 8 are set to 0 in the grid itself. Outside IQK mode cell 7 is
                ' not a required cell, and this keeps the CSng calls and label text below from
                ' failing.
                If row.Cells(7).Value Is System.DBNull.Value Then
                    row.Cells(7).Value = 0
                End If
                If row.Cells(8).Value Is System.DBNull.Value Then
                    row.Cells(8).Value = 0
                End If

                ' In IQK mode target and tolerance come from the row. Otherwise they come from the
                ' two text boxes.
                If IsIQK Then
                    Sollwert = CSng(row.Cells(7).Value) 'concentration
                    Delta = CSng(row.Cells(8).Value) 'unity
                Else
                    ' Commas are turned into dots inside the text boxes because Val only accepts a
                    ' dot as decimal separator. Val("2,5") gives 2, while Val("2.5") gives 2.5.
                    If txtGrenzwert.Text.Trim <> String.Empty Then
                        txtGrenzwert.Text = txtGrenzwert.Text.Replace(",", ".")
                    End If
                    If txtToleranz.Text.Trim <> String.Empty Then
                        txtToleranz.Text = txtToleranz.Text.Replace(",", ".")
                    End If
                    Sollwert = CSng(Val(txtGrenzwert.Text)) 'concentration
                    Delta = CSng(Val(txtToleranz.Text)) 'unity
                End If

                lbltxtSollwert.Text = row.Cells(7).Value.ToString.Trim
                StandardValue = CSng(row.Cells(7).Value)
                lbltxtMesswert.Text = Messwert.ToString(CI).Trim

                lbltxtTestLOT.Text = row.Cells(9).Value.ToString.Trim
                lbltxtStandardLOT.Text = row.Cells(10).Value.ToString.Trim
                ' The limits are target minus and plus tolerance. For example, Sollwert 10 and
                ' Delta 0.5 give 9.5 and 10.5.
                lbltxtGrenzeVon.Text = (Sollwert - Delta).ToString(CI).Trim
                lbltxtGrenzeBis.Text = (Sollwert + Delta).ToString(CI).Trim


                txtStandard.Text = String.Empty
                Dim SN As String = String.Empty
                ' Only method "3101" passes its serial number to the test-data lookup. All other
                ' methods pass an empty string.
                If Methodennummer = "3101" Then
                    SN = Seriennummer
                End If
                Dim Daten() As String = Nothing
                ' Numbers from 200 to 299 with fewer than four characters use the special-methods
                ' table. For example, "250" goes there, while "0250" has length 4 and goes to
                ' FindTestData.
                If CInt(Val(Methodennummer)) > 199 And CInt(Val(Methodennummer)) < 300 And Methodennummer.Length < 4 Then
                    Daten = FindSpecialTestData(Methodennummer, Methodenname)
                    ' Daten(5) holds the method type. Any value other than "0" stops the load
                    ' after the earlier labels have already been updated. If no special row was
                    ' found, Daten(5) is Nothing, and Visual Basic string comparison treats that
                    ' as "", so the message also appears.
                    If Daten(5) <> "0" Then
                        Dim mtext As String = MyParent._lang.GetLangVal("frmIQK", "MethodeNichtGeeignet")
                        mtext = mtext.Replace("XXXXX", Methodennummer)
                        MessageBox.Show(mtext, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Else
                    Daten = FindTestData(row, Methodennummer, SN)
                End If
                ' Nothing entries become a single space so that the Trim calls below never meet a
                ' null reference.
                For i As Integer = 0 To Daten.GetUpperBound(0)
                    If Daten(i) Is Nothing Then
                        Daten(i) = " "
                    End If
                Next

                lbltxtEinheit.Text = Daten(0)
                ' Outside IQK mode a nonblank unit is copied to both extra unit labels. A blank
                ' unit falls back to the method-table unit from Get_Sollwert, which shows its own
                ' message if the method is missing.
                If Daten(0).Trim <> String.Empty AndAlso IsIQK = False Then
                    lblEinheit2.Text = Daten(0)
                    lblEinheit3.Text = Daten(0)
                End If
                Kenngröße = Daten(1)
                lbltxtBereichVon.Text = Daten(2)
                lbltxtBereichBis.Text = Daten(3)
                Wellenlänge = Daten(4)
                If Daten(0).Trim = String.Empty And IsIQK = False Then
                    lblEinheit2.Text = Get_Sollwert(Methodennummer).Einheit
                End If


            Else
                ' Maps the reported position to the column name used in the log text. Positions 10
                ' to 30 occur only in IQK mode.
                Dim NullText As String = String.Empty
                Select Case NullPosition
                    Case 10
                        NullText = "LOT_ST"
                    Case 20
                        NullText = "LOT_Test"
                    Case 30
                        NullText = "ST_CONC"
                    Case 40
                        NullText = "SerialNumber"
                    Case 50
                        NullText = "Operator"
                    Case 60
                        NullText = "Value"
                    Case 70
                        NullText = "Number"
                    Case 80
                        NullText = "Name"
                End Select
                Dim cText As String = "frmIQK, Sub FillWindow" & vbCrLf
                cText &= " - datarow field " & NullText & " is dbnull in position " & NullPosition.ToString(CI)
                WriteError("Sub FillWindow, " & cText, Nothing)
            End If
        Catch ex As Exception
            WriteError("Sub FillWindow, Row = " & row.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns seven strings: unit, citation form, range from, range to, wavelength, extra field,
    ''' standard index. The first five default to a space and the last two to Nothing. A match also
    ''' sets the form-level Stellen from Dezimale. If no row matches, a message is shown and the
    ''' defaults are returned.
    ''' </summary>
    Private Function FindTestData(ByRef row As DataGridViewRow, ByVal Nr As String, ByVal SN As String) As String()
        Dim Daten() As String = New String(6) {" ", " ", " ", " ", " ", Nothing, Nothing}
        Dim dr As System.Data.DataRow = GetTestDataRow(row, Nr, SN)
        Try
            If dr IsNot Nothing Then
                'WL, Zitierform, Dezimale, Einheit

                Daten(0) = dr.Item("Einheit").ToString
                Daten(1) = dr.Item("Zitierform").ToString
                Daten(2) = dr.Item("von").ToString
                Daten(3) = dr.Item("bis").ToString
                Daten(4) = dr.Item("WL").ToString
                Daten(5) = dr.Item("Zusatz").ToString
                Daten(6) = dr.Item("ST_INDEX").ToString
                ' If Dezimale is DBNull, CInt throws. The error is logged, but the entries filled
                ' above are kept in the returned array.
                Stellen = CInt(dr.Item("Dezimale"))
                dr = Nothing
            Else
                Dim mtext As String = MyParent._lang.GetLangVal("frmIQK", "MethodeNichtGeeignet")
                mtext = mtext.Replace("XXXXX", Nr)
                MessageBox.Show(mtext, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            WriteError("Function FindTestData, Nr = " & Nr, ex)
        Finally
            dr = Nothing
        End Try

        Return Daten
    End Function

    ''' <summary>
    ''' Uses the same seven-slot layout as FindTestData. Slot 5 holds METHOD_TYPE and slot 6 is
    ''' empty. The special-methods table and its view are loaded once, the first time
    ''' dt_Special_Methods is Nothing. Unlike FindTestData, a missing row shows no message and
    ''' returns the defaults.
    ''' </summary>
    Private Function FindSpecialTestData(ByVal Nr As String, ByVal mName As String) As String()
        Dim Daten() As String = New String(6) {" ", " ", " ", " ", " ", Nothing, Nothing}
        If dt_Special_Methods Is Nothing Then
            dt_Special_Methods = MyParent._Quariria_DB_Manager.Get_Special_Methods_Data_Table
            dv_Special_Methods = New DataView(dt_Special_Methods)
        End If

        Dim dr As System.Data.DataRow = GetSpecialTestDataRow(Nr, mName)
        Try
            If dr IsNot Nothing Then
                'UNIT, FORM, RANGE_1, RANGE_2, DECIMALS, WAVELENGTH_1, METHOD_TYPE, REMARKS, SPRAY, SP_TEXT, IS_TITRATION, CHANCELLATION, CHANCELLED_BY, DO_TODAY, NO_ACTION, EU, DL, DL_AMOUNT, DL_FREQU, DL_First, DL_Last, Last_Used, LAST_CHANGED, CHANGED_BY, DELETED

                Daten(0) = dr.Item("UNIT").ToString
                Daten(1) = dr.Item("FORM").ToString
                Daten(2) = dr.Item("RANGE_1").ToString
                Daten(3) = dr.Item("RANGE_2").ToString
                Daten(4) = dr.Item("WAVELENGTH_1").ToString
                Daten(5) = dr.Item("Method_TYPE").ToString
                Daten(6) = String.Empty
                Stellen = CInt(dr.Item("DECIMALS"))

                dr = Nothing
            End If
        Catch ex As Exception
            WriteError("Function FindTestData, Nr = " & Nr, ex)
        Finally
            dr = Nothing
        End Try

        Return Daten
    End Function

    ''' <summary>
    ''' Parses with exactly the given pattern under the invariant culture. Text that does not match
    ''' throws FormatException to the caller.
    ''' </summary>
    Private Shared Function MakeDateFromString(ByVal Datum As String, ByVal DatumFormat As String) As DateTime
        Return DateTime.ParseExact(Datum, DatumFormat, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Filters dv_MN_Teste to non-deleted tests sorted by test number and adds one text line per
    ''' test to lstTest2. A blank localized name still adds a six-space line, so item h always
    ''' matches view row h. If the view is empty, neither list is cleared and old items remain.
    ''' </summary>
    Private Sub FillTestLists()
        'Füllt die Liste mit den Einträgen der MD-Teste
        Try
            ' The name column depends on the current language, built as "Name_" plus the ISO code.
            Dim LangRowName As String = "Name_" & MyParent._lang.Get_ISO_Code
            dv_MN_Teste.RowFilter = "[DELETED] = FALSE"
            dv_MN_Teste.Sort = "Test"
            If dv_MN_Teste.Count > 0 Then
                lstTest2.Items.Clear()
                lstStandard2.Items.Clear()
                Dim h As Integer
                For h = 0 To dv_MN_Teste.Count - 1
                    Dim r As System.Data.DataRow = dv_MN_Teste.Item(h).Row
                    Dim TestName As String = r(LangRowName).ToString
                    TestName = TestName.Trim
                    Dim sText As String = String.Empty
                    If TestName = String.Empty Then
                        sText = "      "
                    Else
                        sText = r(3).ToString & " " & r(LangRowName).ToString & " " & r(7).ToString & " " & r(6).ToString & " " & r(5).ToString & " mm"
                    End If
                    lstTest2.Items.Add(sText)
                Next
            End If
        Catch ex As Exception
            WriteError("Sub FillTestLists", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Has two parts. First it computes the mean and sample standard deviation of all tTable
    ''' readings. Then it sets the form's Sollwert and Delta. The local Sollwert and Messwert hide
    ''' the form members of the same names, which is why Me. is used for the form fields. The result
    ''' is False after Get_Sollwert has reported the method as not found (von = -99).
    ''' </summary>
    Private Function GetSollwert(ByVal myMethodennummer As String) As Boolean
        Dim Sollwert As Sollwert1 = Nothing
        Dim r As System.Data.DataRow = Nothing

        Dim Messwert As Single = -99.0
        Try
            ' Statistische Kennzahlen berechnen 
            Mittelwert = 0.0
            Stdabw = 0.0
            Using dv_Temp As New DataView(tTable)
                If Sortsuccess Then
                    dv_Temp.Sort = "Sort_1, Sort_2, Sort_3"
                Else
                    dv_Temp.Sort = tTable.Columns(3).ColumnName
                End If

                Dim i As Integer

                For i = 0 To dv_Temp.Count - 1
                    r = dv_Temp.Item(i).Row
                    Messwert = CSng(r.Item(4))
                    ' A reading of 0 is replaced by the value GetKorrektValue derives from the
                    ' row's remark. The same replacement is used in both passes so mean and
                    ' deviation see identical values.
                    If Messwert = 0 Then Messwert = GetKorrektValue(r)
                    Mittelwert = Mittelwert + Messwert
                Next
                If dv_Temp.Count > 0 Then Mittelwert = Mittelwert / dv_Temp.Count
                For i = 0 To dv_Temp.Count - 1
                    r = dv_Temp.Item(i).Row
                    Messwert = CSng(r.Item(4))
                    If Messwert = 0 Then Messwert = GetKorrektValue(r)
                    Stdabw = CSng(Stdabw + Math.Pow(Mittelwert - Messwert, 2))
                Next
                ' This is the sample standard deviation, dividing by n - 1. For readings 1, 2 and
                ' 3 the mean is 2, the squared deviations sum to 2, 2 / 2 = 1, and the square root
                ' is 1. With one record the deviation stays 0, with none the mean as well.
                If dv_Temp.Count > 1 Then Stdabw /= dv_Temp.Count - 1
                Stdabw = CSng(Math.Sqrt(Stdabw))
                ' Both results are rounded to two decimals only at the end. The deviation is
                ' computed from the unrounded mean.
                Mittelwert = CSng(Math.Round(CDbl(Mittelwert), 2))
                Stdabw = CSng(Math.Round(CDbl(Stdabw), 2))
            End Using

            ' Modes 0 and 1 derive the target from the method range. Any other index, including -1
            ' for no selection, uses the mean and deviation instead.
            If lstAuswertung.SelectedIndex < 2 And lstAuswertung.SelectedIndex > -1 Then
                ' Existing values are kept unless the target or tolerance is zero or the limit
                ' text box is blank.
                If Me.Sollwert = 0 Or Me.Delta = 0 Or txtGrenzwert.Text.Trim = String.Empty Then
                    Sollwert = Get_Sollwert(myMethodennummer)
                    If Sollwert.von > -99 Then
                        If lstAuswertung.SelectedIndex = 0 Then
                            ' Mode 0 uses the midpoint, rounded to Stellen decimals. Delta is half
                            ' the distance from the midpoint to the 80 % point of the range. For
                            ' example, von 0, bis 10 and Stellen 1 give Sollwert 5 and Delta (8 -
                            ' 5) / 2 = 1.5.
                            Me.Sollwert = CSng(Math.Round(CDbl((Sollwert.bis - Sollwert.von) / 2 + Sollwert.von), Stellen))
                            Me.Delta = CSng((Sollwert.bis - Sollwert.von) * 0.8 + Sollwert.von) - Me.Sollwert
                            Me.Delta = Me.Delta / 2
                        Else
                            Me.Sollwert = CSng(Math.Round(CDbl((Sollwert.bis - Sollwert.von) / 2 + Sollwert.von), Stellen))
                            ' Mode 1 uses half the distance from the lower bound to the midpoint.
                            ' For the same range this gives Delta (5 - 0) / 2 = 2.5.
                            Me.Delta = Me.Sollwert - Sollwert.von
                            Me.Delta = Me.Delta / 2
                        End If
                    Else
                        Me.Sollwert = 0
                        Me.Delta = 0
                    End If
                End If
            Else
                Me.Sollwert = Mittelwert
                Me.Delta = Stdabw
            End If
        Catch ex As Exception
            WriteError("Sub GetSollwert", ex)
        End Try
        If Sollwert.von > -99 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Splits on ";" and converts each part with Val, so empty or non-numeric parts become 0. For
    ''' example, "3;7;" gives {3, 7, 0}. Any exception returns {0, 0}.
    ''' </summary>
    Private Function Get_Seperated_Standard_IDs(ByVal IDs As String) As Integer()
        Try
            Dim d() As String = IDs.Split(CChar(";"))
            Dim id((d.GetUpperBound(0))) As Integer
            Dim i As Integer
            For i = 0 To d.GetUpperBound(0)
                id(i) = CInt(Val(d(i)))
            Next
            Return id

        Catch ex As Exception
            WriteError("Function Get_Seperated_Standard_IDs, IDs = " & IDs, ex)
            Dim v(1) As Integer
            v(0) = 0
            v(1) = 0
            Return v
        End Try
    End Function


    ''' <summary>
    ''' Starts from the defaults 0, 0, 1 decimal and no unit, then reads the first non-deleted row
    ''' for the method number. A missing method shows a message and sets -99 in every numeric field,
    ''' which callers test as the not-found marker. The view's filter stays set to this method
    ''' afterwards.
    ''' </summary>
    Private Function Get_Sollwert(ByVal MethodenNummer As String) As Sollwert1
        Dim Sollwert As Sollwert1 = Nothing
        Dim r As System.Data.DataRow = Nothing
        Sollwert.bis = 0.0
        Sollwert.von = 0.0
        Sollwert.Stellen = 1
        Sollwert.Einheit = String.Empty

        Try
            dv_MN_Teste.RowFilter = "[Test] = '" & MethodenNummer.Trim & "' AND [DELETED] = False"

            If dv_MN_Teste.Count > 0 Then
                r = dv_MN_Teste.Item(0).Row
                Sollwert.von = CSng(r("von"))
                Sollwert.bis = CSng(r("bis"))
                Sollwert.Stellen = CInt(r("Dezimale"))
                Sollwert.Einheit = r.Item("Einheit").ToString
            Else
                Dim mtext As String = MyParent._lang.GetLangVal("frmIQK", "MethodeNotFound")
                mtext = mtext.Replace("XXXXX", MethodenNummer)
                MessageBox.Show(mtext, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Sollwert.von = -99
                Sollwert.bis = -99
                Sollwert.Stellen = -99
                Sollwert.Einheit = String.Empty
            End If

        Catch ex As Exception
            WriteError("Function GetSollwert, MethodenNummerr = " & MethodenNummer, ex)
        Finally
            r = Nothing
        End Try
        Return Sollwert
    End Function

    ''' <summary>
    ''' Returns True only when the method exists and its Dezimale differs from Stellen2, and in that
    ''' case updates Stellen2. An empty method number, a missing method or an equal value returns
    ''' False and leaves Stellen2 unchanged.
    ''' </summary>
    Private Function CheckDigits(ByVal Methodennummer2 As String, ByRef Stellen2 As Integer) As Boolean
        If Methodennummer2 = String.Empty Then Return False
        Dim r As System.Data.DataRow = Nothing

        Try
            dv_MN_Teste.RowFilter = "[Test] = '" & Methodennummer2.Trim & "' AND [DELETED] = False"

            If dv_MN_Teste.Count > 0 Then
                r = dv_MN_Teste.Item(0).Row
                Dim Dezimale As Integer = CInt(r("Dezimale"))
                If Dezimale <> Stellen2 Then
                    Stellen2 = Dezimale
                    Return True
                End If
            End If

        Catch ex As Exception
            WriteError("Function CheckDigits, MethodenNummer2 = " & Methodennummer2 & ", Stellen = " & Stellen.ToString(CI), ex)
        Finally
            r = Nothing
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Outside IQK mode the grid also shows only rows whose LOT_TEST is empty.
    ''' </summary>
    Private Function GetRowFilter() As String
        'liefert den Standardfilter für das Grid je nach Form
        If IsIQK Then
            Return "[deleted] = False"
        Else
            Return "[deleted] =False AND [LOT_TEST] = ''"
        End If
    End Function
    ''' <summary>
    ''' Copies the first non-deleted standard with the given ID into Standard. If nothing matches,
    ''' Standard is left unchanged. Tolerance is half the range, so von 4 and bis 6 give 1.
    ''' </summary>
    Private Sub FillStandard(ByVal ST_Index As Integer, ByRef Standard As ControlStandard)
        ' Standarddaten anzeigen
        Try
            With dv_MN_Standards
                .RowFilter = "[ID] = " & ST_Index.ToString(CI) & " AND [DELETED] = False"
                If .Count > 0 Then
                    Dim r As System.Data.DataRow = .Item(0).Row
                    Standard.LAST_CHANGED = r.Item("LAST_CHANGED").ToString
                    Standard.CHANGED_BY = r.Item("CHANGED_BY").ToString
                    Standard.Concentration = CSng(r.Item("Concentration"))
                    Standard.Formula = r.Item("Form").ToString
                    Standard.Name_DE = r.Item("NAME_DE").ToString
                    Standard.Name_EN = r.Item("NAME_EN").ToString
                    Standard.REF = r.Item("REF").ToString
                    Standard.FromValue = CSng(r.Item("von"))
                    Standard.ToValue = CSng(r.Item("bis"))
                    Standard.Unit = r.Item("Unit").ToString
                    Standard.Tolerance = (Standard.ToValue - Standard.FromValue) / 2
                End If
            End With
        Catch ex As Exception
            WriteError("Sub FillStandard, ST_Index = " & ST_Index.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the remark in column 11. A "&gt;" marks an estimated value. If the remark holds no
    ''' estimate, the result is 1.1 times the method's upper limit, with the method number taken
    ''' from column 0, so bis 20 gives 22. A "&lt;" returns the estimate, or 0 if there is none.
    ''' Without either marker, column 4 is returned. Any exception is logged and yields 0.
    ''' </summary>
    Private Function GetKorrektValue(ByRef dr As System.Data.DataRow) As Single
        'Überprüft, ob der Messwert übercodiert ist und estimiert den Wert
        Try

            If dr(4) Is System.DBNull.Value Then
                dr(0) = 0
            End If
            Dim Bem As String = dr(11).ToString
            Dim MEstim As Single = 0
            If Bem.IndexOf(">", StringComparison.Ordinal) > -1 Then 'Kennung dafür, ein Estimated Value
                MEstim = GetEstimatedValue(Bem)
                If MEstim = 0 Then
                    ' Überlaufbereich (dr(0)=0)
                    ' Mittelwert bilden, Abweichungen finden, Wert auffüllen.
                    ' Wert = Sollwert*1.1
                    Dim MethodenNr As String = dr(0).ToString
                    GetKorrektValue = CSng(Get_Sollwert(MethodenNr).bis * 1.1)
                Else
                    GetKorrektValue = MEstim
                End If
            Else
                If Bem.IndexOf("<", StringComparison.Ordinal) > -1 Then
                    'Kennung, dass infestation
                    MEstim = GetEstimatedValue(Bem)
                    GetKorrektValue = MEstim
                Else
                    GetKorrektValue = CSng(dr(4))
                End If
            End If
            Exit Function
        Catch ex As Exception
            WriteError("Function GetKorrektValue", ex)
        End Try
        Return 0.0
    End Function

    Private Function GetEstimatedValue(ByVal Bemerkung As String) As Single
        ' Die Bemerkungszeile wird geparst und sämtliche Informationen bezüglich des estimierten Messwertes entnommen.
        Try
            ' Schmalspur: nur wenn der Wert zwischen Klammern steht wird er hier verwendet (das bedeutet, dass er vom Ingenieur so festgelegt wurde):
            Dim i As Integer = Bemerkung.IndexOf("~", StringComparison.Ordinal)
            If i > -1 Then
                Dim j As Integer = Bemerkung.IndexOf(")", i + 1, StringComparison.Ordinal)
                If j > -1 Then
                    ' Commas become dots, and Val stops at the first character it cannot read. For
                    ' example, "x (~12,5 mg)" gives "12,5 mg", then "12.5 mg", then 12.5. A
                    ' missing "~" or ")" returns 0.
                    Dim Mess As String = Bemerkung.Substring(i + 1, j - (i + 1))
                    Mess = Mess.Replace(",", ".").Trim
                    Return CSng(Val(Mess))
                End If
            End If
        Catch ex As Exception
            WriteError("Function GetEstimatedValue, Bemerkung = " & Bemerkung, ex)
        End Try

        Return 0.0
    End Function

    Private Sub lstAuswahl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAuswahl.SelectedIndexChanged
        'Jedesmal, wenn ein Anwender ausgewählt wird, sollen nur die Zeilen des Anwenders
        'angezeigt werden.
        'Selektieren der entsprechenden Daten in der Tabelle
        Try
            ' Selection changes are ignored until the form is loaded and activated.
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub
            If lstAuswahl.SelectedIndex > -1 Then
                ' Each selection builds a fresh DataView over ds.Tables(1) and binds it to the
                ' grid.
                dv = New DataView(ds.Tables(1))

                Dim nRowFilter As String = String.Empty
                ' Entry 0 shows all rows through the standard filter. Other entries filter by
                ' operator when rbtAnwender is checked and by location otherwise, keeping only
                ' rows whose XMLNames(13) flag is True.
                If lstAuswahl.SelectedIndex = 0 Then
                    nRowFilter = GetRowFilter()
                Else
                    If rbtAnwender.Checked Then
                        If IsIQK Then
                            ' Single quotes are doubled so the name stays one literal in the
                            ' filter expression. For example, a'b becomes a''b.
                            nRowFilter = "[deleted]=False AND [" & XMLNames(10) & "]='" & lstAuswahl.Text.Trim.Replace("'", "''") & "' AND [" & XMLNames(13) & "]=True"
                        Else
                            nRowFilter = "[deleted]=False AND [" & Me.XMLNames(10) & "]='" & lstAuswahl.Text.Trim.Replace("'", "''") & "' AND [LOT_TEST] = '' AND [" & Me.XMLNames(13) & "]=True"
                        End If
                    Else
                        If IsIQK Then
                            nRowFilter = "[deleted]=False AND [" & XMLNames(2) & "]='" & lstAuswahl.Text.Trim.Replace("'", "''") & "' AND [" & XMLNames(13) & "]=True"
                        Else
                            nRowFilter = "[deleted]=False AND [" & XMLNames(2) & "]='" & lstAuswahl.Text.Trim.Replace("'", "''") & "' AND [LOT_TEST] = '' AND [" & XMLNames(13) & "]=True"
                        End If
                    End If
                End If

                dv.RowFilter = nRowFilter
                Grid1.DataSource = dv
                ' Decimals are applied again after rebinding, because the new view replaces the
                ' grid's rows.
                SetGridDigits()

                If Grid1.Rows.Count > 0 Then
                    Grid1.Rows(0).Cells(0).Selected = True
                    ' Selecting the first cell and calling the click handler loads that row into
                    ' the form, in the same way a user click would.
                    Grid1_CellClick(sender, New System.Windows.Forms.DataGridViewCellEventArgs(0, 0))
                End If
                rbtSelectedUser.Checked = True
            End If
            SetRowCountText()
        Catch ex As Exception
            WriteError("Sub ComboBox1_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub rbtAllUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAllUsers.CheckedChanged
        Try
            If IsLoaded = False Then Exit Sub
            If IsActivated = False Then Exit Sub
            If rbtAllUsers.Checked Then
                ' Setting SelectedIndex to 0 raises lstAuswahl_SelectedIndexChanged if the index
                ' actually changes, which rebinds the grid to all rows.
                lstAuswahl.SelectedIndex = 0
                lstAuswahl.Text = String.Empty
            End If
            SetRowCountText()
        Catch ex As Exception
            WriteError("Sub rbtAllUsers_CheckedChanged", ex)
        End Try
    End Sub

End Class
