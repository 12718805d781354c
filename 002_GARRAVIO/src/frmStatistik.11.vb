' Builds a plain-text statistics report for the clipboard, and saves and loads calibration methods
' as encrypted XML files. Saving runs Get_XML_Dataset for the empty two-table schema, then
' SaveXMLMethod fills it from the form controls and from rows 0 to Messpunkte - 1 of dt (column 1
' as x, column 2 as y, column 3 as the used flag). SaveXMLMethod then writes tmp.xml in the method
' folder, encrypts that text and appends Terminator plus a hash. OpenXMLMethod reverses the steps:
' it splits at Terminator, compares the hash, decrypts, rewrites tmp.xml and hands it to
' OpenXMLText. The save and open steps share tmp.xml, dt, Messpunkte and the SavedAsFile flag.
Imports System.Globalization

Partial Friend Class frmStatistik

    Inherits System.Windows.Forms.Form

#Region "Deklarationen Methode speichern, Datatable"

#End Region

#Region "Struktur Informationen Methode speichern"

#End Region

#Region "Steuerelemente"

#End Region

#Region "XML Funktionen"

#Region "Daten Content(Statistikfenster) in die Zwischenablage kopieren"

    ''' <summary>
    ''' Assembles the report in a StringBuilder and copies it to the clipboard in one call at the
    ''' end. The point table, the regression coefficients and the statistics are all picked by
    ''' lstReg.SelectedIndex. If anything throws, the error goes to WriteError and the clipboard is
    ''' left as it was.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Dim MyStb As New Text.StringBuilder(10000)
        Dim Markierung As String
        Dim ShortExt As String
        Dim Firma() As String
        Dim i As Integer

        Dim Konfidenz As String

        Try
            MyParent.SetProtocolLanguage()

            ReDim Firma(3)
            If MyParent._Customer.Z1L <> String.Empty Then
                Firma(0) = MyParent._Customer.Z1L
                Firma(1) = MyParent._Customer.Z1R
                Firma(2) = MyParent._Customer.Z2
                Firma(3) = MyParent._Customer.Z3
            Else
                Firma(0) = MyParent._lang.GetLangVal("PR", "Firma1")
                Firma(1) = MyParent._lang.GetLangVal("PR", "Firma2")
                Firma(2) = MyParent._lang.GetLangVal("PR", "Firma3")
                Firma(3) = MyParent._lang.GetLangVal("General", "Companyemail")
            End If

            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Title") & "      " & MyParent.Get_Date_String & ControlChars.NewLine)
            MyStb.Append("QUARIRIA®  UV/VIS" & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("General", "Operator") & " : " & MyParent._MN_User.User_Name & ControlChars.NewLine)

            If chkSimulation.Checked Then
                MyStb.Append(MyParent._lang.GetLangVal("frmStatistik", "SimulationMode") & ControlChars.NewLine)
            End If
            MyStb.Append(ControlChars.NewLine)

            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Anzahl") & " : " & GetAllPoints.ToString(CI) & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : " & lstWellenlänge.Text & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Unit") & lstEinheit.Text & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Reg") & " : " & lstReg.Text & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Typ") & " : ")
            If optWater.Checked = True Then
                MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Blind1") & ControlChars.NewLine)
            Else
                MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Blind2") & ControlChars.NewLine)
            End If
            MyStb.Append(ControlChars.NewLine & MyParent._lang.GetLangVal("General", "Werte") & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Standard") & ControlChars.Tab & ControlChars.Tab)
            MyStb.Append(MyParent._lang.GetLangVal("frmStatistik", "ShortExt") & ControlChars.Tab & ControlChars.Tab)
            MyStb.Append(lstEinheit.Text & ControlChars.NewLine)
            Markierung = String.Empty


            For i = 0 To Messpunkte - 1
                If CBool(dt.Rows(i).Item(3)) = True Then
                    If Outlier(i) = True Then
                        Markierung = "x"
                    Else
                        Markierung = "*"
                    End If
                Else
                    Markierung = "-"
                End If

                MyStb.Append((i + 1).ToString(CI) & ControlChars.Tab & ControlChars.Tab)
                MyStb.Append(dt.Rows(i).Item(1).ToString & ControlChars.Tab & ControlChars.Tab)
                MyStb.Append(dt.Rows(i).Item(2).ToString & ControlChars.Tab & ControlChars.Tab)
                MyStb.Append(Markierung & ControlChars.NewLine)
            Next

            MyStb.Append(ControlChars.NewLine & ControlChars.NewLine)
            MyStb.Append("* : OK, - : " & MyParent._lang.GetLangVal("frmStatistik", "Entfernt") & ", x : " & MyParent._lang.GetLangVal("frmStatistik", "InvalidValue") & ", ")
            ' Maps the lstAlpha index to a confidence level; index 5 also prints 95 %, and any
            ' other index prints nothing.
            Select Case lstAlpha.SelectedIndex
                Case 0
                    MyStb.Append(" (90%)")
                Case 1
                    MyStb.Append(" (95%)")
                Case 2
                    MyStb.Append(" (99%)")
                Case 3
                    MyStb.Append(" (99.5%)")
                Case 4
                    MyStb.Append(" (99.9%)")
                Case 5
                    MyStb.Append(" (95%)")
            End Select

            MyStb.Append(ControlChars.NewLine & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("frmStatistik", "Gleichung") & ControlChars.NewLine)
            ShortExt = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")

            ' Index 0 to 3 selects a polynomial of degree 1 to 4, and each coefficient array is
            ' read at that same index. Only the linear case prints units. The relative intercept
            ' is 100·|A|/Ymax, for example A = 0.02 and Ymax = 0.8 give 2.5 %. It is left out when
            ' A is exactly zero.
            Select Case lstReg.SelectedIndex
                Case 0
                    MyStb.Append("Y = B * x + A" & ControlChars.NewLine)
                    MyStb.Append("A = " & Math.Round(A(0), 4).ToString(CI) & "  [" & ShortExt & "]" & ControlChars.NewLine)
                    MyStb.Append("B = " & Math.Round(B(0), 4).ToString(CI) & "  [" & ShortExt & "/" & lstEinheit.Text & "]" & ControlChars.NewLine)

                    If A(0) <> 0 Then
                        MyStb.Append("A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(0)) / Ymax, 3).ToString(CI) & " %" & ControlChars.NewLine)
                    End If

                Case 1
                    MyStb.Append("Y = C *x^2 + B1 * x + A" & ControlChars.NewLine)
                    MyStb.Append("A = " & Math.Round(A(1), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("B = " & Math.Round(B(1), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("C = " & Math.Round(C(1), 4).ToString(CI) & ControlChars.NewLine)

                    If A(1) <> 0 Then
                        MyStb.Append("A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(1)) / Ymax, 3).ToString(CI) & " %" & ControlChars.NewLine)
                    End If
                Case 2
                    MyStb.Append("Y = D * x^3 + C *x^2 + B * x + A" & ControlChars.NewLine)
                    MyStb.Append("A = " & Math.Round(A(2), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("B = " & Math.Round(B(2), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("C = " & Math.Round(C(2), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("D = " & Math.Round(D(2), 4).ToString(CI) & ControlChars.NewLine)

                    If A(2) <> 0 Then
                        MyStb.Append("A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(2) / Ymax), 3).ToString(CI) & " %" & ControlChars.NewLine)
                    End If
                Case 3
                    MyStb.Append("Y = E * x^4 + D * x^3 + C *x^2 + B * x + A" & ControlChars.NewLine)
                    MyStb.Append("A = " & Math.Round(A(3), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("B = " & Math.Round(B(3), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("C = " & Math.Round(C(3), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("D = " & Math.Round(D(3), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("E = " & Math.Round(Me.E(3), 4).ToString(CI) & ControlChars.NewLine)

                    If A(3) <> 0 Then
                        MyStb.Append("A * 100 / Y(max) = " & Math.Round(100 * Math.Abs(A(3) / Ymax), 3).ToString(CI) & " %" & ControlChars.NewLine)
                    End If
            End Select

            MyStb.Append(ControlChars.NewLine & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Faktoren") & ControlChars.NewLine)

            ' FFaktor holds one row per regression degree, with degree + 1 factors; for example,
            ' row 3 holds F0 to F4.
            Select Case lstReg.SelectedIndex
                Case 0
                    MyStb.Append("F0 = " & Math.Round(FFaktor(0)(0), 4).ToString(CI) & "        [" & lstEinheit.Text & "]" & ControlChars.NewLine)
                    MyStb.Append("F1 = " & Math.Round(FFaktor(0)(1), 4).ToString(CI) & "        [" & lstEinheit.Text & "]" & ControlChars.NewLine)
                Case 1
                    MyStb.Append("F0 = " & Math.Round(FFaktor(1)(0), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F1 = " & Math.Round(FFaktor(1)(1), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F2 = " & Math.Round(FFaktor(1)(2), 4).ToString(CI) & ControlChars.NewLine)
                Case 2
                    MyStb.Append("F0 = " & Math.Round(FFaktor(2)(0), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F1 = " & Math.Round(FFaktor(2)(1), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F2 = " & Math.Round(FFaktor(2)(2), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F3 = " & Math.Round(FFaktor(2)(3), 4).ToString(CI) & ControlChars.NewLine)
                Case 3
                    MyStb.Append("F0 = " & Math.Round(FFaktor(3)(0), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F1 = " & Math.Round(FFaktor(3)(1), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F2 = " & Math.Round(FFaktor(3)(2), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F3 = " & Math.Round(FFaktor(3)(3), 4).ToString(CI) & ControlChars.NewLine)
                    MyStb.Append("F4 = " & Math.Round(FFaktor(3)(4), 4).ToString(CI) & ControlChars.NewLine)
            End Select

            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Title2") & ControlChars.NewLine)
            ' Format uses the current culture here, unlike ToString(CI) above, so these figures
            ' can show a different decimal separator from the coefficients.
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Varianz") & " Va = " & Format(V(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "R") & " R^2 = " & Format(K(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Restst") & " Sy = " & Format(Sy0(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)

            ' The standard deviations of the two linear factors are printed only for the linear
            ' regression.
            If lstReg.SelectedIndex = 0 Then
                MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Stv") & " a S(F0) = " & Format(SF0(0), "0.0000") & ControlChars.NewLine)
                MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "Stv") & " b S(F1) = " & Format(SF1(0), "0.0000") & ControlChars.NewLine)
            End If
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "VerfSt") & " s(x0) = " & Format(verfSt(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)
            MyStb.Append(MyParent._lang.GetLangVal("PrintSM", "VerfVar") & " V(x0) = " & Format(verfVarKo(lstReg.SelectedIndex), "0.0000") & " %" & ControlChars.NewLine)

            MyStb.Append("Sx =" & Format(Sx(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)
            MyStb.Append("Sy =" & Format(Sy(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)
            MyStb.Append("Sxy =" & Format(Sxy(lstReg.SelectedIndex), "0.0000") & ControlChars.NewLine)
            If lstReg.SelectedIndex = 0 Then
                Konfidenz = String.Empty
                Select Case lstAlpha.SelectedIndex
                    Case 0
                        Konfidenz = "0.900"
                    Case 1
                        Konfidenz = "0.950"
                    Case 2
                        Konfidenz = "0.990"
                    Case 3
                        Konfidenz = "0.995"
                    Case 4
                        Konfidenz = "0.999"
                    Case 5
                        Konfidenz = "0.950"
                End Select
                MyStb.Append(MyParent._lang.GetLangVal("frmStatistik", "Nachweisgrenze") & " (DIN 32645) " & MyParent._lang.GetLangVal("frmStatistik", "NG") & " (P: " & Konfidenz & ") " & "= " & Format(Nachweisgrenze, "0.0000") & ControlChars.NewLine)
                MyStb.Append(MyParent._lang.GetLangVal("frmStatistik", "Erfassungsgrenze") & " (DIN 32645) " & MyParent._lang.GetLangVal("frmStatistik", "BG") & " (P: " & Konfidenz & ") " & "= " & Format(Erfassungsgrenze, "0.0000") & ControlChars.NewLine)
                MyStb.Append(MyParent._lang.GetLangVal("frmStatistik", "Bestimmungsgrenze") & " (DIN 32645) " & MyParent._lang.GetLangVal("frmStatistik", "BG") & " (P: " & Konfidenz & ", k=3) " & "= " & Format(Bestimmungsgrenze, "0.0000") & ControlChars.NewLine)

                MyStb.Append("VB(1/2) = ±" & Format(VB1, "0.000") & " " & lstEinheit.Text & ControlChars.NewLine)
            End If
            ' VB2 is printed only for regression index 2, the cubic fit.
            If lstReg.SelectedIndex = 2 Then
                MyStb.Append("VB(1/2) = ±" & Format(VB2, "0.000") & " " & lstEinheit.Text & ControlChars.NewLine)
            End If
            MyStb.Append(Firma(0) & "    " & Firma(1) & ControlChars.NewLine)
            MyStb.Append(Firma(2) & ControlChars.NewLine)
            MyStb.Append(Firma(3) & ControlChars.NewLine)
            Clipboard.SetText(MyStb.ToString)


        Catch ex As System.Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try

        ' Outside the Try block, so the form language is restored even when building the report
        ' failed.
        MyParent.SetFormLanguage()

    End Sub

#End Region

    ''' <summary>
    ''' Hands the wavelength control to the parent each time its text changes.
    ''' </summary>
    Private Sub lstWellenlänge_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstWellenlänge.TextChanged
        MyParent.SetControlWindow(lstWellenlänge)
    End Sub


#Region "XML-Methode speichern"

    ''' <summary>
    ''' Returns True only after the encrypted file has been written. SavedAsFile is set True after a
    ''' rejected path, an existing file or a successful save, and False after an exception. It is
    ''' left untouched when Get_XML_Dataset returns False.
    ''' </summary>
    Private Function SaveXMLMethod(ByVal pfad As String) As Boolean
        '#########################################
        ' XML-Methode speichern
        '#########################################

        Dim MyDs As DataSet = Nothing

        Try


            'erzeuge Inhalt der XML-Tabelle
            If Get_XML_Dataset(MyDs) Then


                'Tabelle Kopfdaten mit Inhalt füllen
                Dim MyTable As DataTable = MyDs.Tables.Item("_HEADER")
                MyTable.Rows.Clear()
                Dim MyRow As DataRow = MyTable.NewRow

                ' The path is rejected when it is empty, when it ends in a backslash (a folder) or
                ' when it contains no ".xml" anywhere, ignoring case. OrElse stops at the empty
                ' test, because Substring(Length - 1) on an empty string would throw. The check
                ' comes after the dataset is built, but the Finally block still disposes it.
                If pfad = String.Empty OrElse pfad.Substring(pfad.Length - 1) = "\" OrElse pfad.IndexOf(".xml", 0, StringComparison.OrdinalIgnoreCase) = -1 Then
                    System.Media.SystemSounds.Hand.Play()
                    SavedAsFile = True
                    Return False
                End If

                ' An existing file is never overwritten; the user gets an error message and the
                ' save returns False.
                If IO.File.Exists(pfad) Then
                    System.Media.SystemSounds.Hand.Play()
                    Dim _message As String = MyParent._lang.GetLangVal("frmOnline", "MessageBox XMLFileExists")
                    MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SavedAsFile = True
                    Return False
                End If

                ' Apart from HEADER_ID and IS_SIMULATION, every header field is stored as text.
                ' Counts and indexes are formatted with CI, and REGRESSION keeps the lstReg index,
                ' which OpenXMLMethod later uses as a content marker.
                MyRow.Item("HEADER_ID") = 1
                MyRow.Item("METHOD_NAME") = txtMethodenName.Text.Trim
                MyRow.Item("POINT_COUNT") = Messpunkte.ToString(CI).Trim
                MyRow.Item("WAVE_LENGTH") = lstWellenlänge.Text.Trim
                MyRow.Item("UNIT") = Get_XML_Unit()

                MyRow.Item("REGRESSION") = lstReg.SelectedIndex.ToString(CI).Trim


                ' -9999 replaces the cuvette index when NoCuvTest is set.
                If NoCuvTest Then
                    MyRow.Item("CUVETTE") = "-9999"
                Else
                    MyRow.Item("CUVETTE") = lstKüvette.SelectedIndex.ToString(CI).Trim
                End If


                ' BLIND_VALUE is "FALSE" when the water option is checked and "TRUE" for the other
                ' blank type.
                If optWater.Checked Then
                    MyRow.Item("BLIND_VALUE") = "FALSE"
                Else
                    MyRow.Item("BLIND_VALUE") = "TRUE"
                End If

                MyRow.Item("REMARC") = txtBemerkung.Text.Trim

                'Ist/Erstellung
                MyRow.Item("CREATION_DATE") = _Ersteller.CreationDate
                ' The creation fields are copied from _Ersteller, not from the current user or
                ' clock.
                MyRow.Item("CREATION_TIME") = _Ersteller.CreationTime
                MyRow.Item("CREATED_BY") = _Ersteller.Name
                MyRow.Item("SERIAL_NO") = _Ersteller.Photometer
                MyRow.Item("IS_SIMULATION") = chkSimulation.Checked



                'Kopfdaten der Methode, welche geschrieben wurden, hinzufügen
                MyTable.Rows.Add(MyRow)


                'Tabelle Werte mit Inhalt füllen
                MyTable = MyDs.Tables.Item("_VALUES")
                MyTable.Rows.Clear()
                Dim Temp As String = String.Empty

                ' VALUE_ID is zero-based. Commas are turned into dots so that values typed with a
                ' decimal comma are stored with a dot, for example "1,25" becomes "1.25". USED is
                ' 1 for a used row and -1 otherwise.
                For I As Integer = 0 To Messpunkte - 1

                    MyRow = MyTable.NewRow
                    MyRow.Item("VALUE_ID") = I.ToString(CI).Trim

                    Temp = dt.Rows(I).Item(1).ToString.Trim
                    Temp = Temp.Replace(",", ".")
                    MyRow.Item("X_VALUE") = Temp

                    Temp = dt.Rows(I).Item(2).ToString.Trim
                    Temp = Temp.Replace(",", ".")
                    MyRow.Item("Y_VALUE") = Temp


                    If CBool(dt.Rows(I).Item(3)) = True Then
                        MyRow.Item("USED") = 1
                    Else
                        MyRow.Item("USED") = -1
                    End If


                    'Messwert hinzufügen
                    MyTable.Rows.Add(MyRow)
                Next I


                ' The XML with its schema is first written in plain text to tmp.xml, then read
                ' back as windows-1252 text so that the parent's encryptor can work on the whole
                ' document as one string.
                Dim FPath As String = MyParent.Get_Method_Folder & "\tmp.xml"
                MyDs.WriteXml(FPath, XmlWriteMode.WriteSchema)

                Dim _data As String
                Dim _checksum As String
                _data = MyParent._Writer.ReadText(FPath, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
                MyParent._Encryptor.Set_Data = _data.ToString
                MyParent._Encryptor.Encrypt()
                _data = MyParent._Encryptor.Get_Data

                ' The hash is taken over the encrypted text; OpenXMLMethod recomputes it over the
                ' same part, everything before Terminator, and compares the two.
                _checksum = MyParent.CreateHash(_data.ToString)
                _data = _data & Terminator & _checksum
                MyParent._Writer.SaveText(_data, pfad, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

                SavedAsFile = True
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            WriteError("Sub SaveXMLMethod, pfad = " & pfad, ex)
            SavedAsFile = False
            Return False
        Finally
            ' Runs on every path, including the early returns, so the dataset is always disposed.
            If MyDs IsNot Nothing Then
                MyDs.Dispose() : MyDs = Nothing
            End If
        End Try

    End Function

#End Region

#Region "Get_XML_Datatable"

    ''' <summary>
    ''' Creates a new DataSet through the ByRef argument with the tables _HEADER and _VALUES. Their
    ''' column names must match what SaveXMLMethod fills and what OpenXMLMethod tests for. The class
    ''' field MyDt is reassigned on the way, so afterwards it refers to the _VALUES table. Returns
    ''' False on an exception, and MyDs may then be partly built.
    ''' </summary>
    Private Function Get_XML_Dataset(ByRef MyDs As DataSet) As Boolean
        '#########################################
        'Get_XML_Dataset
        '#########################################

        Try

            'DataSet erzeugen
            MyDs = New DataSet
            MyDs.Locale = CI


            'Metadaten der Tabelle _HEADER festlegen
            MyDt = New DataTable("_HEADER")
            MyDt.Locale = CI

            'Spalten erzeugen
            Dim MyCol As DataColumn

            ' Only the ID, IS_SIMULATION and USED columns are typed; all measured and numeric
            ' header values are kept as strings.
            MyCol = New DataColumn("HEADER_ID", Type.GetType("System.Int32"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("METHOD_NAME", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("POINT_COUNT", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("WAVE_LENGTH", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("UNIT", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("REGRESSION", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("CUVETTE", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("BLIND_VALUE", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("REMARC", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            'Ist/Erstellung
            MyCol = New DataColumn("CREATION_DATE", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("CREATION_TIME", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("CREATED_BY", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("SERIAL_NO", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("IS_SIMULATION", Type.GetType("System.Boolean"))
            MyDt.Columns.Add(MyCol)


            'DataTable hinzufügen
            MyDs.Tables.Add(MyDt)

            'Metadaten der Tabelle _VALUES festlegen
            MyDt = New DataTable("_VALUES")
            MyDt.Locale = CI
            'Spalten erzeugen

            MyCol = New DataColumn("VALUE_ID", Type.GetType("System.Int32"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("X_VALUE", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("Y_VALUE", Type.GetType("System.String"))
            MyDt.Columns.Add(MyCol)

            MyCol = New DataColumn("USED", Type.GetType("System.Int32"))
            MyDt.Columns.Add(MyCol)

            'DataTable hinzufügen
            MyDs.Tables.Add(MyDt)

            Return True

        Catch ex As System.Exception
            WriteError("Function Get_XML_Dataset", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Replaces umlauts, µ, ß, ~, #, &lt;, &gt; and &amp; in the unit text with placeholder tokens
    ''' before it goes into the XML. For example, "µg/l" becomes "??mu??g/l". Get_Text_Unit turns
    ''' every one of these tokens back.
    ''' </summary>
    Private Function Get_XML_Unit() As String
        Dim Einheit As String = lstEinheit.Text.Trim
        Einheit = Einheit.Replace("µ", "??mu??")
        Einheit = Einheit.Replace("ß", "??ss??")
        Einheit = Einheit.Replace("ä", "??ae??")
        Einheit = Einheit.Replace("ö", "??oe??")
        Einheit = Einheit.Replace("ü", "??ue??")
        Einheit = Einheit.Replace("Ü", "??UE??")
        Einheit = Einheit.Replace("Ö", "??OE??")
        Einheit = Einheit.Replace("Ä", "??AE??")
        Einheit = Einheit.Replace("~", "??tilde??")
        Einheit = Einheit.Replace("#", "??hash??")
        Einheit = Einheit.Replace(">", "??gr??")
        Einheit = Einheit.Replace("<", "??kl??")
        Einheit = Einheit.Replace("&", "??amp??")
        Return Einheit
    End Function

    ''' <summary>
    ''' Used by OpenXMLMethod on the whole decrypted file text. It replaces only µ and ß, so the
    ''' angle brackets and ampersands of the XML markup stay as they are.
    ''' </summary>
    Private Shared Function Get_XML_Unit(ByVal Eingang As String) As String
        Dim Einheit As String = Eingang
        Einheit = Einheit.Replace("µ", "??mu??")
        Einheit = Einheit.Replace("ß", "??ss??")
        Return Einheit
    End Function

    ''' <summary>
    ''' Inverse of the instance Get_XML_Unit. For example, "??kl??5 ??mu??g" becomes "&lt;5 µg".
    ''' </summary>
    Private Shared Function Get_Text_Unit(ByVal Einheit As String) As String
        Dim Eingang As String = Einheit
        Eingang = Eingang.Replace("??mu??", "µ")
        Eingang = Eingang.Replace("??ss??", "ß")
        Eingang = Eingang.Replace("??ae??", "ä")
        Eingang = Eingang.Replace("??oe??", "ö")
        Eingang = Eingang.Replace("??ue??", "ü")
        Eingang = Eingang.Replace("??UE??", "Ü")
        Eingang = Eingang.Replace("??OE??", "Ö")
        Eingang = Eingang.Replace("??AE??", "Ä")
        Eingang = Eingang.Replace("??tilde??", "~")
        Eingang = Eingang.Replace("??gr??", ">")
        Eingang = Eingang.Replace("??kl??", "<")
        Eingang = Eingang.Replace("??amp??", "&")
        Eingang = Eingang.Replace("??hash??", "#")
        Return Eingang
    End Function

#End Region

#Region "XML-Methode importieren"

    ''' <summary>
    ''' Loads a method file saved by SaveXMLMethod. A missing file only gives a beep, and a file
    ''' without Terminator gives the WrongFile message. On a hash mismatch the file may be moved
    ''' aside to a ".cor" copy, and an exception is logged with SavedAsFile set False.
    ''' </summary>
    Private Sub OpenXMLMethod(ByVal Pfad As String)

        Dim _message As String = String.Empty
        Dim _data As String
        Dim _tempdata As String
        Dim _tempfile As String
        Dim _terminator As Integer
        Dim _checksum1 As String ' Checksumme aus Sicherungsdatei
        Dim _checksum2 As String ' Prüfsumme

        Try

            'Is File present?
            If IO.File.Exists(Pfad) = False Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            _data = MyParent._Writer.ReadText(Pfad, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))

            _terminator = _data.IndexOf(Terminator, StringComparison.Ordinal)

            If _terminator = -1 Then
                System.Media.SystemSounds.Hand.Play()
                _message = MyParent._lang.GetLangVal("frmStatistik", "WrongFile")
                MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                SavedAsFile = True
                Exit Sub
            End If

            ' The stored hash is taken from three characters past the start of Terminator to the
            ' end, and the data is everything before Terminator.
            _checksum1 = _data.Substring(_terminator + 3) ' aus Sicherungsdatei
            _data = _data.Substring(0, _terminator)
            _checksum2 = MyParent.CreateHash(_data) ' aus OBS-Datei erzeugt

            ' On a mismatch with _Software.IsSave set, the file is moved aside without asking: it
            ' is copied to Pfad & ".cor", replacing an older copy, and then deleted. Otherwise the
            ' user decides, and Yes goes on to load the file in spite of the mismatch.
            If _checksum1 <> _checksum2 Then
                If MyParent._Software.IsSave Then
                    _message = MyParent._lang.GetLangVal("frmMethodCenter", "CorruptDataFile2")
                    MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' File.Copy overwrites a .cor file left from an earlier failure, so the
                    ' original file is still deleted.
                    IO.File.Copy(Pfad, Pfad & ".cor", True)
                    IO.File.Delete(Pfad)
                    SavedAsFile = True
                    Exit Sub
                Else
                    _message = MyParent._lang.GetLangVal("frmMethodCenter", "CorruptDataFile")
                    Dim _vbResult As Integer = 0
                    _vbResult = MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If _vbResult = DialogResult.No Then
                        IO.File.Copy(Pfad, Pfad & ".cor", True)
                        IO.File.Delete(Pfad)
                        SavedAsFile = True
                        Exit Sub
                    End If
                End If
            End If

            ' Only after decryption can the content be checked. It must contain all three markers,
            ' _HEADER, _VALUES and REGRESSION, or it is refused as the wrong file.
            MyParent._Encryptor.Set_Data = _data
            MyParent._Encryptor.Decrypt()
            _data = MyParent._Encryptor.Get_Data

            If _data.IndexOf("_HEADER", StringComparison.Ordinal) = -1 Or _data.IndexOf("_VALUES", StringComparison.Ordinal) = -1 Or _data.IndexOf("REGRESSION", StringComparison.Ordinal) = -1 Then
                System.Media.SystemSounds.Hand.Play()
                _message = MyParent._lang.GetLangVal("frmStatistik", "WrongFile")
                MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                SavedAsFile = True
                Exit Sub
            End If

            'Lese XML-Text aus und öffne XML-Datei
            _tempfile = MyParent.Get_Method_Folder & "\tmp.xml"
            ' The decrypted XML goes to the same tmp.xml that SaveXMLMethod uses, because
            ' OpenXMLText reads from a path.
            MyParent._Writer.SaveText(_data, _tempfile, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

            ' When the first load fails, a second attempt is made with raw µ and ß in the whole
            ' text replaced by tokens. Only when that also fails is the ImpossibleToLoad message
            ' shown.
            If Not OpenXMLText(_tempfile) Then
                _tempdata = Get_XML_Unit(_data)
                MyParent._Writer.SaveText(_tempdata, _tempfile, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
                If Not OpenXMLText(_tempfile) Then
                    _message = MyParent._lang.GetLangVal("General", "ImpossibleToLoad")
                    MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If
            End If


        Catch ex As System.Exception
            ' Matches XmlException by searching the exception text, which also covers an
            ' XmlException nested as an inner exception. The message is shown before the error is
            ' logged.
            If ex.ToString.IndexOf("XmlException", StringComparison.Ordinal) > -1 Then
                _message = MyParent._lang.GetLangVal("General", "ImpossibleToLoad")
                MessageBox.Show(_message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            WriteError("Sub OpenXMLMethod, Pfadh = " & Pfad, ex)
            SavedAsFile = False
        End Try
    End Sub

#End Region

#End Region

End Class
