' Turns the measured absorbance (Extinktion) into displayed results and exported records, and
' loads the method list that supplies the calculation coefficients. Berechnen computes
' transmission and SAK, then either a linear factor/intercept result (standard mode) or a
' fourth-order polynomial result with an error estimate, and finishes with FillExRow. GetMetList
' reads the method file, parses each row through Get_Left_Method into the shared LeftMethod, and
' fills lstMethoden together with dt2. SaveExportDataset turns the current Result, limits and
' standard check into one ExportTable row for OnlineFenster. RunSampleList feeds each ListTable
' row's name, dilution and nominal value into the same shared fields before calling the
' measurement click handlers.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Friend Class frmStandard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GetMetList appends entries of the form "number  name" here, and SaveExportDataset uses a
    ''' selected index above -1 to take the method number and name from LeftMethod.
    ''' </summary>
    Public WithEvents lstMethoden As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Passed to CheckOfficeButton with False at the end of each calculation, while cmdExcel is
    ''' passed with True.
    ''' </summary>
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdExcel As System.Windows.Forms.Button

    Private Sub Berechnen()
        Dim dec As Integer
        Dim Ext1 As Double
        Dim Ext2 As Double
        Dim x1 As Double
        Dim X2 As Double
        Dim Fehler As Double

        ' Val returns 0 for text that is not a number. Any value outside 0..4 becomes 4, not 0, so
        ' "7" and "-1" both give four decimals.
        dec = CInt(Val(txtDezimalen.Text.Trim))
        If dec < 0 Or dec > 4 Then
            dec = 4
        End If
        Try
            ' When the device reports out of range, no numbers are computed and all three labels
            ' show "ERR". The standard or polynomial result below also checks this flag.
            If Not MyParent._Geraet.OutOfRange Then
                ' Schichtdicke is a Double, so a value of 0 gives Infinity or NaN here rather than an
                ' exception.
                SAK = Me.Extinktion / Schichtdicke
                ' Transmission in percent is 100 / 10^E, so E = 1 gives 10 % and E = 0 gives 100
                ' %.
                Transmission = 10 ^ Me.Extinktion
                Transmission = 100 / Transmission
                Transmission = System.Math.Round(Transmission, 2)
                ' Below 0.501 a fixed absorbance error G_Error is used. Above that the error is 1
                ' % of the absorbance times (1 + dilution). Example: E = 1.0 and dilution 4 give
                ' 0.05 before division by Schichtdicke.
                If Me.Extinktion < 0.501 Then
                    Messfehler = System.Math.Round(frmUVIS.G_Error / Schichtdicke, 1)
                Else
                    Messfehler = System.Math.Round((0.01 * Me.Extinktion * (1 + Verdünnungsfaktor)) / Schichtdicke, 1)
                End If
                ' SAK is rounded only after Messfehler is computed from the unrounded absorbance,
                ' so this rounding does not affect the error.
                SAK = System.Math.Round(SAK, 2)
                lblERes.Text = System.Math.Round(Me.Extinktion, 3).ToString(CI) & "   E"
                lblTRes.Text = Me.Transmission.ToString(CI) & "   %"
                lblSAKRes.Text = Me.SAK.ToString(CI) & Me.MyParent.GetError(Me.Messfehler) & "   1/m"
            Else
                lblERes.Text = "ERR"
                lblTRes.Text = "ERR"
                lblSAKRes.Text = "ERR"
            End If

            ' Standard mode uses the factor and intercept boxes. Otherwise the method coefficients
            ' F0..F4 from the txtF boxes are used.
            If Me.IsStandard Then
                ' Val reads only a dot as the decimal separator, so commas are replaced. The caret
                ' is then moved to the end and the box is focused, so typing continues after the
                ' last character.
                If txtFaktor.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtFaktor.Text = txtFaktor.Text.Replace(",", ".")
                    txtFaktor.SelectionStart = txtFaktor.Text.Length
                    txtFaktor.Focus()
                    txtFaktor.ScrollToCaret()
                End If
                If txtAbschnitt.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtAbschnitt.Text = txtAbschnitt.Text.Replace(",", ".")
                    txtAbschnitt.SelectionStart = txtAbschnitt.Text.Length
                    txtAbschnitt.Focus()
                    txtAbschnitt.ScrollToCaret()
                End If

                ' IsFactor also normalises both boxes and returns False for an empty or zero
                ' factor, in which case the result label is cleared.
                If Me.IsFactor() Then
                    If Not MyParent._Geraet.OutOfRange Then
                        Ext1 = Val(txtFaktor.Text)
                        X2 = Val(txtAbschnitt.Text)
                        ' Result is (factor * E + intercept) * (1 + dilution). For example, factor
                        ' 2, intercept 0.5, E 0.8 and dilution 1 give (1.6 + 0.5) * 2 = 4.2.
                        Result = (Ext1 * Me.Extinktion) + X2
                        Result = Result * (1 + Verdünnungsfaktor)
                        If Extinktion < 0.501 Then
                            ' Unlike the SAK error, this is scaled by the factor and not divided
                            ' by Schichtdicke. For example, E = 1.0, dilution 0 and factor 2 give
                            ' 0.01 * 1 * 1 * 2 = 0.02.
                            Messfehler = System.Math.Round(frmUVIS.G_Error * Ext1, 3)
                        Else
                            Messfehler = System.Math.Round(0.01 * Me.Extinktion * (1 + Verdünnungsfaktor) * Ext1, 3)
                        End If

                        ' The rounded Double is joined with &, so it is converted with the current
                        ' culture, not CI.
                        lblResult2.Text = System.Math.Round(Result, dec) & MyParent.GetError(Me.Messfehler) & " " & lstEinheit.Text
                    Else
                        lblResult2.Text = "ERR"
                    End If
                Else
                    lblResult2.Text = String.Empty
                End If

            Else
                If txtF4.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtF4.Text = txtF4.Text.Replace(",", ".")
                    txtF4.SelectionStart = txtF4.Text.Length
                    txtF4.Focus()
                    txtF4.ScrollToCaret()
                End If
                If txtF3.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtF3.Text = txtF3.Text.Replace(",", ".")
                    txtF3.SelectionStart = txtF3.Text.Length
                    txtF3.Focus()
                    txtF3.ScrollToCaret()
                End If
                If txtF2.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtF2.Text = txtF2.Text.Replace(",", ".")
                    txtF2.SelectionStart = txtF2.Text.Length
                    txtF2.Focus()
                    txtF2.ScrollToCaret()
                End If
                If txtF1.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtF1.Text = txtF1.Text.Replace(",", ".")
                    txtF1.SelectionStart = txtF1.Text.Length
                    txtF1.Focus()
                    txtF1.ScrollToCaret()
                End If
                If txtF0.Text.IndexOf(",", StringComparison.Ordinal) > -1 Then
                    txtF0.Text = txtF0.Text.Replace(",", ".")
                    txtF0.SelectionStart = txtF0.Text.Length
                    txtF0.Focus()
                    txtF0.ScrollToCaret()
                End If

                ' F(i) is the coefficient of E^i. The boxes were normalised above, so Val reads
                ' decimals correctly.
                F(4) = Val(Me.txtF4.Text)
                F(3) = Val(Me.txtF3.Text)
                F(2) = Val(Me.txtF2.Text)
                F(1) = Val(Me.txtF1.Text)
                F(0) = Val(Me.txtF0.Text)
                ' Only F1..F4 are tested. A method with just a constant F0 counts as empty and
                ' clears the result label.
                If F(4) = 0 And F(3) = 0 And F(1) = 0 And F(2) = 0 Then
                    lblResult2.Text = String.Empty
                Else
                    If Not MyParent._Geraet.OutOfRange Then
                        ' Result is (F4 E^4 + F3 E^3 + F2 E^2 + F1 E + F0) * (1 + dilution). For
                        ' example, F1 = 2, F0 = 0.1, the others 0, E = 0.5 and dilution 0 give
                        ' 1.1.
                        Result = F(4) * (Extinktion ^ 4)
                        Result += F(3) * (Extinktion ^ 3)
                        Result += F(2) * (Extinktion ^ 2)
                        Result += F(1) * Extinktion
                        Result += F(0)
                        Result = Result * (1 + Verdünnungsfaktor)
                        'Fehler
                        If Extinktion < 0.501 Then
                            ' Each term is k * F(k) * (E * (1 + dilution))^(k-1) times the
                            ' absorbance error, and the F1 term is multiplied by (1 + dilution).
                            ' With only F1 = 2 and dilution 0, Messfehler is 2 * G_Error. Unlike
                            ' the other branches, this value is not rounded here.
                            Messfehler = 4 * frmUVIS.G_Error * F(4) * ((Extinktion * (1 + Verdünnungsfaktor)) ^ 3)
                            Messfehler += 3 * frmUVIS.G_Error * F(3) * ((Extinktion * (1 + Verdünnungsfaktor)) ^ 2)
                            Messfehler += 2 * frmUVIS.G_Error * F(2) * (Extinktion * (1 + Verdünnungsfaktor))
                            Messfehler += frmUVIS.G_Error * F(1) * (1 + Verdünnungsfaktor)
                        Else
                            ' Above 0.501 the absorbance error is 1 % of E. For example, E = 1.0,
                            ' F1 = 2 and dilution 0 give 0.01 * 2 = 0.02.
                            Fehler = 0.01 * Extinktion
                            Messfehler = 4 * Fehler * F(4) * ((Extinktion * (1 + Verdünnungsfaktor)) ^ 3)
                            Messfehler += 3 * Fehler * F(3) * ((Extinktion * (1 + Verdünnungsfaktor)) ^ 2)
                            Messfehler += 2 * Fehler * F(2) * (Extinktion * (1 + Verdünnungsfaktor))
                            Messfehler += Fehler * F(1) * (1 + Verdünnungsfaktor)
                        End If

                        ' Ext1 and X2 are reused here as the method's lower and upper range
                        ' limits. An empty or non-numeric limit gives 0 through Val, which
                        ' switches that check off.
                        Ext1 = Val(LeftMethod.Range1)
                        X2 = Val(LeftMethod.Range2)
                        lblResult2.Text = System.Math.Round(Result, dec) & MyParent.GetError(Me.Messfehler) & " " & lstEinheit.Text
                        ' The limits are scaled by (1 + dilution) before comparison. For example,
                        ' Range1 = 0.5 with dilution 1 flags any result below 1.0 and shows " < 1
                        ' !  (result unit)" instead of the normal text.
                        If Ext1 > 0 And Result < (Ext1 * (1 + Verdünnungsfaktor)) Then
                            lblResult2.Text = " < " & System.Math.Round(Ext1 * (1 + Verdünnungsfaktor), dec) & " !  ("
                            lblResult2.Text = lblResult2.Text & System.Math.Round(Result, dec).ToString(CI) & lstEinheit.Text & ")"
                        End If
                        If X2 > 0 And Result > (X2 * (1 + Verdünnungsfaktor)) Then
                            lblResult2.Text = " > " & System.Math.Round(X2 * (1 + Verdünnungsfaktor), dec) & " !  ("
                            lblResult2.Text = lblResult2.Text & System.Math.Round(Result, dec).ToString(CI) & lstEinheit.Text & ")"
                        End If

                        ' A nominal value above 0 (set per row by RunSampleList) turns on a
                        ' symmetric tolerance check. For example, nominal 5 and tolerance 0.2 pass
                        ' results from 4.8 to 5.2 inclusive. On failure the label is replaced; on
                        ' success " Std. OK" is appended. In both cases the rounded result follows
                        ' in brackets.
                        If Me.StandardMeasurement.NominalValue > 0 Then
                            If Result < Me.StandardMeasurement.NominalValue - Me.StandardMeasurement.Tolerance Or Result > Me.StandardMeasurement.NominalValue + Me.StandardMeasurement.Tolerance Then
                                lblResult2.Text = "Std. ( " & Me.StandardMeasurement.NominalValue.ToString(CI) & " failed "
                            Else
                                lblResult2.Text &= " Std. OK"
                            End If
                            lblResult2.Text &= "(" & System.Math.Round(Result, dec).ToString(CI) & ")"
                        End If
                    Else
                        lblResult2.Text = "Err"
                    End If
                End If
            End If

            MyParent.CheckOfficeButton(cmdExcel, True)
            MyParent.CheckOfficeButton(cmdOpenOffice, False)

            ' The label is repainted and pending window messages are processed before the
            ' remaining steps run.
            lblResult2.Refresh()
            Application.DoEvents()

            ' After each calculation the zero checkbox is made available again and unchecked.
            chkNeuNull.Enabled = True
            chkNeuNull.Checked = False

            ' FillExRow runs only when no exception was raised above.
            FillExRow()

        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so labels may be left partly updated.
            WriteError("Sub Berechnen", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when the factor box holds a non-zero number. As a side effect it writes
    ''' comma-normalised text back to both boxes. The intercept is accepted with any value, and
    ''' empty text counts as 0.
    ''' </summary>
    Private Function IsFactor() As Boolean
        Dim erg As Boolean
        Dim a As String
        Dim b As String
        Dim Fact As Double

        erg = True
        a = txtFaktor.Text
        b = txtAbschnitt.Text

        Try
            a = a.Replace(",", ".")
            txtFaktor.Text = a

            b = b.Replace(",", ".")
            txtAbschnitt.Text = b
            ' Val("") is 0, so an empty box also fails the zero test.
            If a = String.Empty Or Val(a) = 0 Then
                erg = False
            End If
            Fact = Val(txtFaktor.Text)

            If Double.IsNaN(Fact) Then
                erg = False
            End If
            If Double.IsNegativeInfinity(Fact) Then
                erg = False
            End If
            If Double.IsPositiveInfinity(Fact) Then
                erg = False
            End If
            If Fact = 0 Then
                erg = False
            End If
            If Double.IsNaN(Fact) Then
                erg = False
            End If
        Catch myex As Exception
            WriteError("Function IsFactor", myex)
        End Try
        Return erg
    End Function

    ''' <summary>
    ''' Stores the turbidimeter reading in TrübungsCheck, which SaveExportDataset later exports. It
    ''' returns False, after showing a warning, when the reading exceeds the device's NTU border or
    ''' 100. Any value above 100 fails whatever the border is. It also returns False when an
    ''' exception occurs.
    ''' </summary>
    Private Function CheckForTurbidity() As Boolean
        Dim mymesg As String

        Try
            TrübungsCheck = Me.MyParent._Turbidimeter.Get_NTU

            If TrübungsCheck > Me.MyParent._Geraet.GetNTUBorder Or TrübungsCheck > 100 Then
                mymesg = Me.MyParent._lang.GetLangVal("General", "IsTurbid")
                MessageBox.Show(mymesg, Me.MyParent._lang.GetLangVal("General", "MessageBox Warnung"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
                Return False
            End If
            Return True

        Catch ex As Exception
            WriteError("Function CheckForTurbidity", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies columns 1..27 of a method row into LeftMethod as strings, so the row needs at least
    ''' 28 columns. Column 0 is not read.
    ''' </summary>
    Private Sub Get_Left_Method(ByVal r As DataRow)
        Try
            ' LeftMethod is reset first, so fields not assigned below keep their initialised
            ' values.
            Me.InitializeLeftMethod()
            LeftMethod.MethodNumber = r.Item(1).ToString
            LeftMethod.MethodName = r.Item(2).ToString
            LeftMethod.MethodType = r.Item(3).ToString
            LeftMethod.CalculationType = r.Item(4).ToString
            LeftMethod.Wavelength1 = r.Item(5).ToString
            LeftMethod.Wavelength2 = r.Item(6).ToString
            LeftMethod.Wavelength3 = r.Item(7).ToString
            LeftMethod.Wavelength4 = r.Item(8).ToString
            LeftMethod.Unit = r.Item(9).ToString
            LeftMethod.Form = r.Item(10).ToString
            LeftMethod.Cuvette = r.Item(11).ToString
            LeftMethod.F0 = r.Item(12).ToString
            LeftMethod.F1 = r.Item(13).ToString
            LeftMethod.F2 = r.Item(14).ToString
            LeftMethod.F3 = r.Item(15).ToString
            LeftMethod.F4 = r.Item(16).ToString
            LeftMethod.Range1 = r.Item(17).ToString
            LeftMethod.Range2 = r.Item(18).ToString
            LeftMethod.Decimals = r.Item(19).ToString
            LeftMethod.Direction = r.Item(20).ToString
            LeftMethod.Correction = r.Item(21).ToString
            LeftMethod.Time1 = r.Item(22).ToString
            LeftMethod.Time2 = r.Item(23).ToString
            LeftMethod.IsScanKinetic = r.Item(24).ToString
            LeftMethod.ScanKineticNumber = r.Item(25).ToString
            LeftMethod.ScanKineticTime = r.Item(26).ToString
            LeftMethod.MeasureTurbidity = r.Item(27).ToString

            ' Only an empty string or a single space counts as blank. Blank Unit and Form become
            ' "0", and a blank name becomes "unknown".
            If LeftMethod.Unit = String.Empty Or LeftMethod.Unit = " " Then LeftMethod.Unit = "0"
            If LeftMethod.Form = String.Empty Or LeftMethod.Form = " " Then LeftMethod.Form = "0"
            If LeftMethod.MethodName = String.Empty Or LeftMethod.MethodName = " " Then LeftMethod.MethodName = "unknown"

            ' Commas become dots so that later Val calls on the coefficients and limits parse the
            ' decimals.
            LeftMethod.ScanKineticTime = LeftMethod.ScanKineticTime.Replace(",", ".")
            LeftMethod.F0 = LeftMethod.F0.Replace(",", ".")
            LeftMethod.F1 = LeftMethod.F1.Replace(",", ".")
            LeftMethod.F2 = LeftMethod.F2.Replace(",", ".")
            LeftMethod.F3 = LeftMethod.F3.Replace(",", ".")
            LeftMethod.F4 = LeftMethod.F4.Replace(",", ".")

            LeftMethod.Range1 = LeftMethod.Range1.Replace(",", ".")
            LeftMethod.Range2 = LeftMethod.Range2.Replace(",", ".")

            ' For MethodType "0" the calculation type is derived from which coefficients are not
            ' the literal "0". Later tests override earlier ones, so nonzero F2, F3 and F4 give
            ' "3". A text such as "0.0" counts as non-zero. If F2 is "0" but F3 is not, no test
            ' matches and the stored CalculationType stays.
            If LeftMethod.MethodType = "0" And LeftMethod.F2 = "0" And LeftMethod.F3 = "0" And LeftMethod.F4 = "0" Then
                LeftMethod.CalculationType = "0"
            End If
            If LeftMethod.MethodType = "0" And LeftMethod.F2 <> "0" Then
                LeftMethod.CalculationType = "1"
            End If
            If LeftMethod.MethodType = "0" And LeftMethod.F2 <> "0" And LeftMethod.F3 <> "0" Then
                LeftMethod.CalculationType = "2"
            End If
            If LeftMethod.MethodType = "0" And LeftMethod.F2 <> "0" And LeftMethod.F3 <> "0" And LeftMethod.F4 <> "0" Then
                LeftMethod.CalculationType = "3"
            End If

        Catch ex As Exception
            ' On failure LeftMethod may be partly filled. The error is logged and the caller
            ' continues.
            WriteError("Sub Get_Method, r = " & r.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Treats DataDir as a file path. EncryptIni(path, False) makes the file readable, and
    ''' EncryptIni(path, True) is called again once it has been read. IsDecrypted tells the Catch
    ''' block whether that second call is still owed.
    ''' </summary>
    Private Sub GetMetList()
        Dim x As Integer
        Dim r As Integer
        Dim c As Integer
        Dim IsDecrypted As Boolean = False

        Try
            If System.IO.File.Exists(DataDir) Then
                MyParent.EncryptIni(DataDir, False)
                IsDecrypted = True
                ds1 = New DataSet
                ds1.Locale = CI

                MyParent._Writer.Reset_XML_Counter()
                MyParent._Writer.DS_Read_XML(DataDir, ds1, System.Text.Encoding.GetEncoding("windows-1252"))
                ' With two tables the method rows are in the second one; otherwise the first table
                ' is used.
                If ds1.Tables.Count = 2 Then
                    dt1 = ds1.Tables.Item(1)
                Else
                    dt1 = ds1.Tables(0)
                End If

                ' dt2 gets dt1's column names and types, so the index-based copy below lines up
                ' column for column.
                dt2 = New DataTable
                dt2.Locale = CI

                For x = 0 To dt1.Columns.Count - 1
                    dt2.Columns.Add(dt1.Columns.Item(x).ColumnName, dt1.Columns.Item(x).DataType)
                Next

                ' The file is re-encrypted right after reading, before the rows are processed, so
                ' an exception in the row loop does not call EncryptIni again.
                MyParent.EncryptIni(DataDir, True)
                IsDecrypted = False
                InitializeLeftMethod()
                If dt1.Rows.Count > 0 Then
                    For r = 0 To dt1.Rows.Count - 1
                        dr1 = dt1.Rows(r)
                        ' A DELETED value that CBool cannot convert throws and ends the loop
                        ' through the Catch.
                        If Not CBool(dr1.Item("DELETED")) Then
                            Get_Left_Method(dr1)
                            If LeftMethod.MethodType = "0" Then
                                ' Items are appended to lstMethoden and rows to dt2 in the same
                                ' order, for non-deleted rows of MethodType "0" only.
                                lstMethoden.Items.Add(LeftMethod.MethodNumber & "  " & LeftMethod.MethodName)
                                dr2 = dt2.NewRow
                                For c = 0 To dt2.Columns.Count - 1
                                    dr2.Item(c) = dr1.Item(c)
                                Next
                                dt2.Rows.Add(dr2)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            WriteError("Sub GetMetList", ex)
            If IsDecrypted Then MyParent.EncryptIni(DataDir, True)

        End Try
        ' LeftMethod is reset after loading, so it does not keep the last parsed row.
        InitializeLeftMethod()
    End Sub

    ''' <summary>
    ''' A negative myNTU means a photometric result. Zero or above is a turbidity value that
    ''' replaces the result and the message number.
    ''' </summary>
    Private Sub SaveExportDataset(ByVal myNTU As Integer)
        Dim MyResult As Double = 0
        Dim myMeldung As String
        Dim UpperLimit As Double
        Dim LowerLimit As Double
        Dim MyMesgNr As String
        Dim MyMesgTyp As String
        Dim MyMesgOrt As String
        Dim MyDec As Integer

        myMeldung = String.Empty
        MyMesgTyp = String.Empty
        MyMesgNr = String.Empty
        MyMesgOrt = String.Empty

        Try
            If txtOrt.Text.Trim <> String.Empty Then
                MyMesgOrt = txtOrt.Text.Trim
            Else
                MyMesgOrt = MyParent._lang.GetLangVal("XML_Photometer", "Ort")
            End If

            ' The message number is 200 in standard mode, the method number when a method is
            ' selected, and 201 otherwise. Turbidity then overrides it with 360 (EBC) or 906
            ' (NTU).
            If Me.IsStandard Then
                MyMesgNr = "200"
                MyMesgTyp = MyParent._lang.GetLangVal("frmStatistik", "Spalte2") & "(" & lstWellenlänge.Text & ")"
            Else
                If lstMethoden.SelectedIndex > -1 Then
                    MyMesgNr = LeftMethod.MethodNumber
                    MyMesgTyp = LeftMethod.MethodName
                Else
                    MyMesgNr = "201"
                    MyMesgTyp = MyParent._lang.GetLangVal("frmStatistik", "Spalte2") & "(" & lstWellenlänge.Text & " nm)"
                End If
            End If

            If myNTU > -1 Then
                If rdbEBC.Checked Then
                    MyMesgNr = "360"
                    MyMesgTyp = MyParent._lang.GetLangVal("frmStandard", "Truebung") & " EBC (860 nm/<90°)"
                Else
                    MyMesgNr = "906"
                    MyMesgTyp = MyParent._lang.GetLangVal("frmStandard", "Truebung") & " NTU (860 nm/<90°)"
                End If
            End If
            ' As in Berechnen, Val returns 0 for text that is not a number.
            MyDec = CInt(Val(txtDezimalen.Text.Trim))

            ' An empty result label means no concentration was computed, so the absorbance rounded
            ' to 3 places (or the turbidity value) is exported. Only in the other branch is MyDec
            ' clamped to 0..4, and here negatives become 0, whereas Berechnen uses 4.
            If lblResult2.Text.Trim = String.Empty Then
                If myNTU < 0 Then
                    MyResult = System.Math.Round(Me.Extinktion, 3)
                Else
                    MyResult = myNTU
                End If
            Else
                If MyDec > 4 Then MyDec = 4
                If MyDec < 0 Then MyDec = 0
                If myNTU < 0 Then
                    MyResult = System.Math.Round(Me.Result, MyDec)
                Else
                    MyResult = myNTU
                End If
            End If
            If txtBezeichnung.Text <> String.Empty Then myMeldung = txtBezeichnung.Text
            ' -999 is replaced by 0, and the note ">180" (EBC) or "> 700" is added.
            If MyResult = -999 Then
                MyResult = 0
                If rdbEBC.Checked Then
                    myMeldung = myMeldung & " >180"
                Else
                    myMeldung = myMeldung & " > 700"
                End If
            End If

            ' The three checks are chained, so only one applies: out of range, then the standard
            ' tolerance, then the method limits. Out of range and a failed limit both export 0,
            ' while a failed standard keeps the value.
            If MyParent._Geraet.OutOfRange Then
                Dim ShortExt As String = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
                myMeldung = myMeldung & ", > 3.5" & ShortExt
                MyResult = 0
            ElseIf Me.StandardMeasurement.NominalValue > 0 Then
                If MyResult < Me.StandardMeasurement.NominalValue - Me.StandardMeasurement.Tolerance Or MyResult > Me.StandardMeasurement.NominalValue + Me.StandardMeasurement.Tolerance Then
                    myMeldung &= ", Std. ( " & Me.StandardMeasurement.NominalValue.ToString(CI) & " failed ("
                    myMeldung &= MyResult.ToString(CI) & ")"
                Else
                    myMeldung &= ", Std. OK"
                End If
            Else
                If myNTU < 0 Then
                    ' LowerLimit holds the lower limit (the method's Range1) and UpperLimit the upper
                    ' (its Range2). Dividing the result by (1 + dilution) matches the display
                    ' check, which multiplies the limits instead.
                    LowerLimit = Val(LeftMethod.Range1)
                    UpperLimit = Val(LeftMethod.Range2)

                    ' For example, Range1 = 0.5, dilution 1 and result 0.8 give 0.8 / 2 = 0.4 <
                    ' 0.5. The note ", < 0.5 (0.8)" is added and 0 is exported.
                    If LowerLimit > 0 And MyResult / (1 + Verdünnungsfaktor) < LowerLimit Then
                        myMeldung = myMeldung & ", < " & LowerLimit.ToString(CI) & " (" & MyResult.ToString(CI) & ")"
                        MyResult = 0
                    End If
                    If UpperLimit > 0 And MyResult / (1 + Verdünnungsfaktor) > UpperLimit Then
                        myMeldung = myMeldung & ", > " & UpperLimit.ToString(CI) & " (" & MyResult.ToString(CI) & ")"
                        MyResult = 0
                    End If
                    ' The turbidity note is added only in this branch: no turbidity value, not out
                    ' of range, and no standard.
                    If SampleIsTurbid Then
                        myMeldung = myMeldung & ", " & Me.MyParent._lang.GetLangVal("General", "IsTurbidlbl")
                    End If
                End If
            End If

            ' Row layout: 0 number, 1 type, 2 location, 3 date, 4 time, 5 counter, 6 value, 7
            ' unit, 8 note, 9 dilution, 10 user, 11 serial number, 12 decimals, 20 absorbance, 22
            ' turbidity. Columns 14, 15, 18 and 19 are not set here.
            ExportRow = ExportTable.NewRow

            ExportRow.Item(0) = MyMesgNr
            ExportRow.Item(1) = MyMesgTyp
            ExportRow.Item(2) = MyMesgOrt
            ExportRow.Item(3) = MyParent.Get_Date_String
            ExportRow.Item(4) = MyParent.Get_Time_String
            ExportRow.Item(5) = Counter.ToString(CI)
            ExportRow.Item(6) = MyResult
            ' The unit is EBC or NTU when the turbidity options are visible. Otherwise it is the
            ' unit combo's text.
            If Me.rdbEBC.Visible Then
                If rdbEBC.Checked Then
                    ExportRow.Item(7) = "EBC"
                Else
                    ExportRow.Item(7) = "NTU"
                End If
            Else
                ExportRow.Item(7) = lstEinheit.Text
            End If

            ExportRow.Item(8) = myMeldung
            ExportRow.Item(9) = Verdünnungsfaktor.ToString(CI)
            ExportRow.Item(10) = MyParent._MN_User.User_Name
            ExportRow.Item(11) = MyParent._Geraet.LetzteSeriennummer
            ExportRow.Item(12) = MyDec
            ExportRow.Item(13) = True
            ExportRow.Item(16) = String.Empty
            ExportRow.Item(17) = String.Empty

            ExportRow.Item(20) = Extinktion
            ExportRow.Item(21) = False
            ' TrübungsCheck holds the last reading stored by CheckForTurbidity. It is written only
            ' when it is not negative.
            If TrübungsCheck > -1 Then
                ExportRow.Item(22) = TrübungsCheck
            End If

            ' The row is handed to the online window, and the local reference is then cleared.
            OnlineFenster.Set_Test_Table(ExportRow)
            ExportRow = Nothing

        Catch ex As Exception
            WriteError("Sub SaveExportDataset, myNTU = " & myNTU.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one measurement per ListTable row through the normal click handlers, and afterwards
    ''' removes the rows that were measured. If an exception occurs mid-run, the removal loop is
    ''' skipped and no rows are removed.
    ''' </summary>
    Private Sub RunSampleList(ByVal IsNTU As Boolean)
        Dim r As Integer
        Dim x As Integer
        Dim Gemessen() As Boolean
        Dim drDel As DataRow = Nothing

        Try
            ReDim Gemessen(ListTable.Rows.Count - 1)
            For r = 0 To ListTable.Rows.Count - 1
                Gemessen(r) = False
            Next

            For r = 0 To ListTable.Rows.Count - 1
                ' Window messages are processed before each row, and chkUseList is read after each
                ' row, so unchecking it during a run stops after the current row.
                Application.DoEvents()

                ' The standard is reset for every row, so a nominal value from one row does not
                ' carry over to the next.
                Me.StandardMeasurement.NominalValue = 0
                Me.StandardMeasurement.Tolerance = 0
                txtBezeichnung.Text = ListTable.Rows(r).Item(1).ToString
                txtNummer.Text = txtBezeichnung.Text
                ' CInt rounds rather than truncates, so a dilution of 1.5 in the list becomes 2.
                Verdünnungsfaktor = CInt(ListTable.Rows(r).Item(2))
                If CInt(ListTable.Rows(r).Item(4)) <> 0 Then
                    Me.StandardMeasurement.NominalValue = CDbl(ListTable.Rows(r).Item(5))
                    Me.StandardMeasurement.Tolerance = CDbl(ListTable.Rows(r).Item(6))
                End If
                ' Column 3 is appended only to the description; the number box keeps column 1
                ' alone.
                If ListTable.Rows(r).Item(3).ToString <> String.Empty Then
                    txtBezeichnung.Text &= " / " & ListTable.Rows(r).Item(3).ToString
                End If

                If IsNTU Then
                    cmdTrübung_Click(New Object, New System.EventArgs)
                Else
                    cmdOK_Click(New Object, New System.EventArgs)
                End If
                Gemessen(r) = True
                If Not chkUseList.Checked Then Exit For
            Next

            ' Rows are removed from the end backwards, so the indexes still to be visited stay
            ' valid.
            For x = ListTable.Rows.Count - 1 To 0 Step -1
                drDel = ListTable.Rows(x)
                If Gemessen(x) Then
                    ListTable.Rows.Remove(drDel)
                End If
            Next
            chkUseList.Checked = False
        Catch ex As Exception
            WriteError("Sub RunSampleList", ex)
        Finally
            drDel = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resets the shared Seite counter when a print job ends, so the next job starts from zero.
    ''' </summary>
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        Seite = 0
    End Sub


End Class
