' Moves photometer method definitions between the instrument, the left data table (dt1, via dv1)
' and the right list (dt2), and starts measurements from the chosen left method. Get_Right_Method
' fills RightMethod from the text the device returns. WriteIntoXMLDataBase and SaveInPhotometer
' store a method locally or on the device. WriteIntoXMLDataBase reports through AntwortSenden and
' SaveInPhotometer through ErfolgreichGespeichert. The three Ausführen routines read LeftMethod,
' set the parent's _tData, and call ScanAusloesen or MakeKinetic; SetCuvetteType must run before
' ParametersAreSet is raised. Print_Method and Copy_Method both take their text from
' Get_Method_Text for the chosen side.
Imports System.Globalization
Imports System.Threading

Partial Friend Class frmMethodCenter

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches one method from the photometer as a semicolon-separated record and copies its
    ''' fields, by position, into RightMethod.
    ''' </summary>
    Private Sub Get_Right_Method(ByVal Nummer As Integer)

        Dim head As String, ary() As String
        Dim teiler() As Char = {";"c}
        Dim i As Integer, DoubleTemp As Double

        Dim strMethodNumber As String

        ' The number is formatted with CI so the request string matches what GetMet expects,
        ' whatever the UI culture.
        strMethodNumber = Nummer.ToString(CI).Trim

        head = MyParent._Com1.GetMet(strMethodNumber.Trim)
        ' Field order is fixed: 0 number, 1 name, 2 method type, 3 calculation type, 4–7
        ' wavelengths, 8 unit, 9 form, 10 cuvette, 11–15 factors F0–F4, 16–17 ranges, 18 decimals,
        ' 19 direction, 20 correction, 21–22 times, 23 barcode.
        ary = head.Split(teiler)

        Try
            For i = 0 To ary.GetUpperBound(0)
                ary(i) = ary(i).Trim
            Next i

            ' Fewer than 23 fields returns silently, leaving RightMethod as it was and logging
            ' nothing.
            If ary.GetUpperBound(0) < 22 Then
                Exit Sub
            End If

            RightMethod.MethodNumber = ary(0)
            RightMethod.MethodName = ary(1)
            RightMethod.MethodType = ary(2)
            RightMethod.CalculationType = ary(3)
            RightMethod.Wavelength1 = ary(4)
            RightMethod.Wavelength2 = ary(5)
            RightMethod.Wavelength3 = ary(6)
            RightMethod.Wavelength4 = ary(7)
            RightMethod.Unit = ary(8)
            RightMethod.Form = ary(9)
            RightMethod.Cuvette = ary(10)

            ' The factors are kept as the photometer holds them; a zero factor becomes "0".
            DoubleTemp = Val(ary(11).Trim)
            ' Val reads only the leading number, with a dot as decimal separator, so an empty
            ' field gives 0. If CI formats with a comma, the replacements further down turn it
            ' back into a dot.
            RightMethod.F0 = DoubleTemp.ToString(CI)
            DoubleTemp = Val(ary(12).Trim)
            RightMethod.F1 = DoubleTemp.ToString(CI)
            DoubleTemp = Val(ary(13).Trim)
            RightMethod.F2 = DoubleTemp.ToString(CI)
            DoubleTemp = Val(ary(14).Trim)
            RightMethod.F3 = DoubleTemp.ToString(CI)
            DoubleTemp = Val(ary(15).Trim)
            RightMethod.F4 = DoubleTemp.ToString(CI)

            RightMethod.Range1 = ary(16)
            RightMethod.Range2 = ary(17)
            RightMethod.Decimals = ary(18)
            RightMethod.Direction = ary(19)
            RightMethod.Correction = ary(20)
            RightMethod.Time1 = ary(21)
            RightMethod.Time2 = ary(22)

            ' The barcode number is read from the 24th field only when the device allows
            ' self-calibration; otherwise it is forced to 0.
            If MyParent._Geraet.AllowSelfCalibration Then
                RightMethod.BAR_Code_Number = CInt(Val(ary(23)))
            Else
                RightMethod.BAR_Code_Number = 0
            End If

            ' The photometer record carries no scan-kinetic data, so these are set to "0" for
            ' every method read this way.
            RightMethod.IsScanKinetic = "0"
            RightMethod.ScanKineticNumber = "0"
            RightMethod.ScanKineticTime = "0"

            ' A "?" in the unit is turned back into the micro sign.
            RightMethod.Unit = RightMethod.Unit.Replace("?", "µ")

            ' Empty or single-space unit and form become "0", and an empty name becomes "unknown",
            ' so the later numeric and text conversions never meet a blank.
            If (RightMethod.Unit = String.Empty Or RightMethod.Unit = " ") Then
                RightMethod.Unit = "0"
            End If

            If (RightMethod.Form = String.Empty Or RightMethod.Form = " ") Then
                RightMethod.Form = "0"
            End If

            If (RightMethod.MethodName = String.Empty Or RightMethod.MethodName = " ") Then
                RightMethod.MethodName = "unknown"
            End If

            RightMethod.MeasureTurbidity = "0"

            ' All stored decimals use a dot, which is what Val expects when WriteIntoXMLDataBase
            ' reads them back.
            RightMethod.ScanKineticTime = RightMethod.ScanKineticTime.Replace(",", ".")
            RightMethod.F0 = RightMethod.F0.Replace(",", ".")
            RightMethod.F1 = RightMethod.F1.Replace(",", ".")
            RightMethod.F2 = RightMethod.F2.Replace(",", ".")
            RightMethod.F3 = RightMethod.F3.Replace(",", ".")
            RightMethod.F4 = RightMethod.F4.Replace(",", ".")
            RightMethod.F1 = RightMethod.F1.Replace(",", ".")
            RightMethod.F2 = RightMethod.F2.Replace(",", ".")
            RightMethod.F3 = RightMethod.F3.Replace(",", ".")
            RightMethod.F4 = RightMethod.F4.Replace(",", ".")
            RightMethod.Range1 = RightMethod.Range1.Replace(",", ".")
            RightMethod.Range2 = RightMethod.Range2.Replace(",", ".")

            ' For method type "0", the calculation type follows from how many factors from F2 on
            ' are non-zero, and later tests overwrite earlier ones. Example: F2 = "1.5", F3 =
            ' "0.2", F4 = "0" gives "1" and then "2". With F2 = "0" but F3 or F4 set, no test
            ' matches and the device value stays.
            If RightMethod.MethodType = "0" And RightMethod.F2 = "0" And RightMethod.F3 = "0" And RightMethod.F4 = "0" Then
                RightMethod.CalculationType = "0"
            End If
            If RightMethod.MethodType = "0" And Not RightMethod.F2 = "0" Then
                RightMethod.CalculationType = "1"
            End If
            If RightMethod.MethodType = "0" And Not RightMethod.F2 = "0" And Not RightMethod.F3 = "0" Then
                RightMethod.CalculationType = "2"
            End If
            If RightMethod.MethodType = "0" And Not RightMethod.F2 = "0" And Not RightMethod.F3 = "0" And Not RightMethod.F4 = "0" Then
                RightMethod.CalculationType = "3"
            End If


            Exit Sub

        Catch ex As Exception
            ' A failure part-way leaves RightMethod partly updated; the error is only logged.
            WriteError("Sub Get_Right_Method, Nummer = " & Nummer.ToString(CI), ex)
            Exit Sub
        Finally
            ary = Nothing
            head = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes a method into the left table, either updating the row whose first column equals
    ''' LastMethodIndex when WasEdited is set, or appending a new row.
    ''' </summary>
    Private Sub WriteIntoXMLDataBase(ByVal M As frmUVIS.MethodParameter, ByVal WasEdited As Boolean)

        Dim r As DataRow = Nothing
        Dim NewRow As Boolean = False
        Dim i As Integer
        Dim j As Integer
        Dim Treffer As Integer = -99

        ' AntwortSenden starts as "False" and becomes "true" only after the row has been
        ' committed.
        AntwortSenden = "False"

        Try

            If WasEdited Then

                ' The search runs through the view dv1, not dt1, so it sees only rows the view
                ' currently shows; the first match wins.
                i = dv1.Count

                If i > 0 Then
                    For j = 0 To i - 1
                        r = dv1(j).Row
                        If CInt(r(0)) = LastMethodIndex Then
                            Treffer = j
                            Exit For
                        End If
                    Next j
                Else
                    r = dt1.NewRow()
                    NewRow = True
                End If

            End If

            ' No match, or a plain insert, yields a fresh row that is added to dt1 below.
            If Treffer < 0 Or (Not WasEdited) Then
                r = dt1.NewRow()
                NewRow = True
            End If

            ' An edited method keeps its ID; a new one gets the next free ID from GetMaxLeftIndex.
            If WasEdited Then
                r("Method_ID") = LastMethodIndex
            Else
                r("Method_ID") = GetMaxLeftIndex()
            End If

            ' Val turns non-numeric text into 0 instead of failing, so bad fields are stored as
            ' zeros. CInt rounds to the nearest integer.
            r("Method_NUMBER") = CInt(Val(M.MethodNumber.Trim))
            r("Method_NAME") = M.MethodName.Trim
            r("Method_TYPE") = CInt(Val(M.MethodType.Trim))
            r("CALCULATION_TYPE") = CInt(Val(M.CalculationType.Trim))
            r("WAVELENGTH_1") = CInt(Val(M.Wavelength1.Trim))
            r("WAVELENGTH_2") = CInt(Val(M.Wavelength2.Trim))
            r("WAVELENGTH_3") = CInt(Val(M.Wavelength3.Trim))
            r("WAVELENGTH_4") = CInt(Val(M.Wavelength4.Trim))
            r("UNIT") = M.Unit.Trim
            r("FORM") = M.Form.Trim
            r("CUVETTE") = CInt(Val(M.Cuvette.Trim))
            r("F0") = Val(M.F0.Trim)
            r("F1") = Val(M.F1.Trim)
            r("F2") = Val(M.F2.Trim)
            r("F3") = Val(M.F3.Trim)
            r("F4") = Val(M.F4.Trim)
            r("RANGE_1") = Val(M.Range1.Trim)
            r("RANGE_2") = Val(M.Range2.Trim)
            r("DECIMALS") = CInt(Val(M.Decimals.Trim))
            r("DIRECTION") = CInt(Val(M.Direction.Trim))
            r("CORRECTION") = CInt(Val(M.Correction.Trim))
            r("TIME_1") = CInt(Val(M.Time1.Trim))
            r("TIME_2") = CInt(Val(M.Time2.Trim))
            r("IS_SCAN_CINETIC") = CInt(Val(M.IsScanKinetic.Trim))
            r("SCAN_CINETIC_NUMBER") = CInt(Val(M.ScanKineticNumber.Trim))
            r("SCAN_CINETIC_TIME") = Val(M.ScanKineticTime.Trim)
            r("TURBIDITY") = CInt(Val(M.MeasureTurbidity.Trim))
            r("BARCODE") = M.BAR_Code_Number
            r("CREATED") = MyParent.Get_Date_String
            r("DELETED") = False

            ' An existing row is edited in place and must not be added a second time.
            If NewRow Then
                dt1.Rows.Add(r)
            End If

            ' AcceptChanges marks every row unchanged, so these edits no longer appear as pending
            ' changes in dt1 or ds1.
            dt1.AcceptChanges()
            ds1.AcceptChanges()

            AntwortSenden = "true"

            DataGrid1.Refresh()

            Exit Sub
        Catch ex As Exception
            WriteError("Sub WriteIntoXMLDataBase, M = " & M.ToString & ", WasEdited = " & WasEdited.ToString, ex)
            AntwortSenden = "False"
            Exit Sub
        Finally
            r = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row holding the method's number, name, unit and form to the right table and
    ''' repaints its grid.
    ''' </summary>
    Private Sub WriteToRightTable(ByVal Neu As frmUVIS.MethodParameter)

        Dim r As DataRow = Nothing

        Try
            r = dt2.NewRow()

            r("Nummer") = Neu.MethodNumber
            r("Name") = Neu.MethodName
            r("Unit") = Neu.Unit
            r("Form") = Neu.Form

            dt2.Rows.Add(r)
            DataGrid2.Refresh()
            Exit Sub

        Catch ex As Exception
            WriteError("Sub WriteToRightTable, Neu = " & Neu.ToString, ex)
            Exit Sub
        Finally
            r = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns one more than the largest ID in dt1's first column. IDs 0, 3 and 7 give 8, and an
    ''' empty table gives 0 because the search starts at -1.
    ''' </summary>
    Private Function GetMaxLeftIndex() As Integer

        Dim i, ICount As Integer
        Try
            ICount = -1
            For i = 0 To dt1.Rows.Count - 1
                If CInt(dt1.Rows(i)(0)) > ICount Then
                    ICount = CInt(dt1.Rows(i)(0))
                End If
            Next i

            Return ICount + 1

        Catch ex As Exception
            WriteError("Function GetMaxLeftIndex", ex)
            ' -99 signals failure to the caller instead of an ID.
            GetMaxLeftIndex = -99
        End Try
    End Function

    ''' <summary>
    ''' Deletes on the photometer the method whose number is in the row's first cell.
    ''' </summary>
    Private Sub DeleteFromPhotometer(ByRef row As DataGridViewRow)

        Dim Zahl As String
        Try
            If Not row Is Nothing Then
                Zahl = CInt(row.Cells(0).Value).ToString(CI).Trim
                ' Only numbers 200 to 299 are sent to DelMet; any other number is left on the
                ' device and nothing is logged.
                If Val(Zahl) > 199 And Val(Zahl) < 300 Then
                    MyParent._Com1.DelMet(Zahl)
                    MyParent._Writer.Save_Message = "   --- method " & Zahl & " deleted from phototmeter"
                End If
            End If

        Catch ex As Exception
            WriteError("Sub DeleteFromPhotometer, row = " & row.ToString, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes a method to the photometer and, when UpdateRowIndex is set, mirrors it into that row
    ''' of the right grid.
    ''' </summary>
    Private Sub SaveInPhotometer(ByVal Neu As frmUVIS.MethodParameter, ByVal IsNew As Boolean)

        Dim ErgebnisS As String
        Try
            If Not Neu.MethodNumber = String.Empty Then
                ErgebnisS = String.Empty

                ' An existing method is deleted first, so SetMet always creates rather than
                ' overwrites; its result is not checked.
                If Not IsNew Then
                    ErgebnisS = MyParent._Com1.DelMet(Neu.MethodNumber)
                End If

                ' The name is cut to its first 15 characters before sending.
                If Neu.MethodName.Length > 15 Then
                    Neu.MethodName = Neu.MethodName.Substring(0, 15)
                End If
                ErgebnisS = MyParent._Com1.SetMet(Neu)

                ' Only a reply of "true", in any letter case, counts as saved.
                If LCase(ErgebnisS) = "true" Then
                    ErfolgreichGespeichert = True
                    MyParent._Writer.Save_Message = "   --- method " & Neu.MethodNumber & " created in phototmeter"
                Else
                    ErfolgreichGespeichert = False
                    MyParent._Writer.Save_Message = "   --- method " & Neu.MethodNumber & " not created in phototmeter (photometer error)"
                End If

                ' -99 means no grid row to update; any other value must be a valid row index of
                ' DataGrid2.
                If UpdateRowIndex > -99 Then
                    Dim updateRow As DataGridViewRow = DataGrid2.Rows(UpdateRowIndex)
                        updateRow.Cells(0).Value = Neu.MethodNumber
                        updateRow.Cells(1).Value = Neu.MethodName
                        updateRow.Cells(2).Value = Neu.Unit
                        updateRow.Cells(3).Value = Neu.Form
                End If
            End If

            Exit Sub

        Catch ex As Exception
            WriteError("Sub SaveInPhotometer, IsNew = " & IsNew.ToString & ", Neu = " & Neu.ToString, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Takes the first reading of a timed series of scans for LeftMethod and arms Timer1 for the
    ''' rest.
    ''' </summary>
    Private Sub ScanKineticAusführen()

        Dim nText As String

        Try
            IsScanKineticRunning = True

            SchonGemessen = 1

            Anzahl = CInt(Val(LeftMethod.ScanKineticNumber.Trim))
            Interval = Val(LeftMethod.ScanKineticTime.Trim)

            ' 2 to 2880 readings and an interval of 0 to 60 minutes are accepted; anything else
            ' plays the error sound and starts nothing.
            If Anzahl < 2 Or Anzahl > 2880 Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            If Interval < 0 Or Interval > 60 Then
                Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            lblToolTip.ForeColor = Color.Red
            MyParent.ToolStripProgressBar1.Minimum = 0
            ' The bar runs from 0 to Anzahl - 1, one step per reading.
            MyParent.ToolStripProgressBar1.Maximum = Anzahl - 1
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True

            ' The interval is in minutes, so 0.5 gives a 30-second countdown. The timer ticks once
            ' per second.
            Sekunden = CInt(Interval * 60)
            Timer1.Interval = 1000

            MyParent._tData.W1 = CInt(Val(LeftMethod.Wavelength1.Trim()))
            MyParent._tData.W2 = CInt(Val(LeftMethod.Wavelength2.Trim()))
            MyParent._tData.Luft = False
            SetCuvetteType()
            MyParent._tData.ParametersAreSet = True

            MyParent._Perform_Scan = True
            MyParent.ScanAusloesen()
            Me.BringToFront()

            ' PresentScan = -1 means no scan was recorded, so there is no time stamp to measure
            ' from.
            If MyParent._Scan_Values.PresentScan = -1 Then
                Exit Sub
            End If
            ' NullPunkt is the time stamp of the first scan, kept as the zero of the series.
            NullPunkt = CInt(MyParent._Scans(MyParent._Scan_Values.PresentScan).TimeStamp)
            AnzeigeZeit = 0

            nText = MyParent._lang.GetLangVal("General", "Messung") & " 1 "
            nText &= MyParent._lang.GetLangVal("frmMethodCenter", "T2") & " " & Anzahl.ToString(CI) & " "
            nText &= MyParent._lang.GetLangVal("frmMethodCenter", "T3")
            lblToolTip.Text = nText

            ' When the scan window is open, its sample name shows the elapsed time, 0 for this
            ' first reading.
            If MyParent.CheckOpenWindow("frmScan") > -99 Then
                MyParent._Scan_Fenster.txtSampleName.Text = MyParent._lang.GetLangVal("frmMethodCenter", "Zeit") & " " & AnzeigeZeit.ToString(CI)
                MyParent._Scan_Fenster.txtSampleName.DeselectAll()
            End If

            If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                MyParent.ToolStripProgressBar1.Value += 1
            Else
                MyParent.ToolStripProgressBar1.Value = 0
            End If

            lblToolTip.Text &= " " & MyParent._lang.GetLangVal("frmMethodCenter", "Sekunden") & " " & Sekunden.ToString(CI)

            ' After this point Timer1 drives the remaining readings.
            Timer1.Enabled = True

            MyParent._Writer.Save_Message = "   --- scan kinetic method no. " & LeftMethod.MethodNumber & " activated"

        Catch ex As Exception
            WriteError("Sub ScanKineticAusführen", ex)
        End Try

        ' These lines run after the Try completes or fails; the early Exit Sub paths above return
        ' before reaching them.
        IsScanKineticRunning = False
        MyParent._Perform_Scan = False
    End Sub

    ''' <summary>
    ''' Starts a kinetic measurement at the first wavelength of LeftMethod, with Time1 as the
    ''' interval and Time2 as the duration.
    ''' </summary>
    Private Sub KineticAusführen()

        Dim Kinetic_Intervall As Integer
        Dim Kinetic_Anzahl As Integer
        Dim Messwellenlänge As String
        Dim Kinetic_Küvettenart As String

        Try
            Messwellenlänge = String.Empty
            Kinetic_Intervall = 0
            Kinetic_Anzahl = 0

            Kinetic_Küvettenart = LeftMethod.Cuvette
            Messwellenlänge = LeftMethod.Wavelength1.Trim
            ' CInt throws on text that is not a number, and a Time1 of 0 makes the division below
            ' infinite so CInt overflows. Both cases go to the Catch, and MakeKinetic is not
            ' called.
            Kinetic_Intervall = CInt(LeftMethod.Time1.Trim)
            Kinetic_Anzahl = CInt(LeftMethod.Time2.Trim)
            ' The count includes the reading at zero. With Time2 = 5 and Time1 = 30, it is 5 *
            ' 60 / 30 + 1 = 11 readings.
            Kinetic_Anzahl = CInt((Kinetic_Anzahl * 60) / (Kinetic_Intervall) + 1)

            ' CInt rounds: Time2 = 5 and Time1 = 45 give 300 / 45 + 1 = 7.67, so 8 readings.
            MyParent.MakeKinetic(Messwellenlänge, Kinetic_Anzahl, Kinetic_Intervall, Kinetic_Küvettenart)

            Exit Sub

        Catch ex As Exception
            WriteError("Sub KineticAusführen", ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs a single scan for LeftMethod. Unlike the scan-kinetic path, CInt here throws on
    ''' non-numeric wavelengths instead of turning them into 0.
    ''' </summary>
    Private Sub ScanAusführen()

        Try

            MyParent._tData.W1 = CInt(LeftMethod.Wavelength1.Trim())
            MyParent._tData.W2 = CInt(LeftMethod.Wavelength2.Trim())
            MyParent._tData.Luft = False
            SetCuvetteType()
            MyParent._tData.ParametersAreSet = True

            MyParent._Perform_Scan = True
            MyParent.ScanAusloesen()

        Catch ex As Exception
            WriteError("Sub ScanAusführen", ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Maps the method's cuvette text to the size in _tData. The match is on the exact string, so
    ''' surrounding spaces fall through to the Else branch.
    ''' </summary>
    Private Sub SetCuvetteType()

        Select Case LeftMethod.Cuvette

            Case "14"
                MyParent._tData.CuvetteType = 14

            Case "10"
                MyParent._tData.CuvetteType = 10

            Case "20"
                MyParent._tData.CuvetteType = 20

            Case "50"
                MyParent._tData.CuvetteType = 50

            ' A 40 mm cuvette is accepted only on devices that have one; otherwise -1 marks it
            ' unavailable.
            Case "40"
                If MyParent._Geraet.Hat40MM Then
                    MyParent._tData.CuvetteType = 40
                Else
                    MyParent._tData.CuvetteType = -1
                End If

            ' -99 marks a cuvette value this method does not know.
            Case Else
                MyParent._tData.CuvetteType = -99

        End Select
    End Sub

    ''' <summary>
    ''' Prints the method text of the given side; an empty text prints nothing.
    ''' </summary>
    Private Sub Print_Method(ByVal Side As Integer)

        Dim ShowPreview As Boolean

        Try

            Protokoll = Get_Method_Text(Side)

            If Not Protokoll = String.Empty Then
                ' Only Ctrl on its own asks for a preview; Ctrl with another modifier does not.
                If Control.ModifierKeys = Keys.Control Then
                    ShowPreview = True
                Else
                    ShowPreview = False
                End If

                MyParent.Print_Protocol(Protokoll, Me.Text, ShowPreview)
            End If

        Catch ex As Exception
            WriteError("Sub Print_Method", ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Copies the method text of the given side to the clipboard.
    ''' </summary>
    Private Sub Copy_Method(ByVal Side As Integer)
        Dim tmpGUID As String = String.Empty
        Try
            Protokoll = Get_Method_Text(Side)
            ' With document IDs enabled, a new ID is written for this copy and appended as the
            ' last line.
            If MyParent._Printer.UseGUID Then
                tmpGUID = MyParent.WriteGUID("MethodCenterToClipboard", Side.ToString(CI))
                Protokoll = Protokoll & vbNewLine & "Document ID : " & tmpGUID
            End If
            ' Blank text is not sent, so the clipboard keeps its old content.
            If Not Protokoll.Trim = String.Empty Then
                System.Windows.Forms.Clipboard.SetText(Protokoll)
            End If

        Catch ex As Exception
            WriteError("Sub Copy_Method, Side = " & Side.ToString(CI), ex)
            Exit Sub
        End Try
    End Sub

End Class
