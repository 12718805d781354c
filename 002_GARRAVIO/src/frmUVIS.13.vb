' Loads the saved labels and integrals of one scan from a clsNetCDF reader into the shared _Scans
' array. It runs the sample list in the first table of Batch_List against the photometer and
' builds the localized DataSet that holds that list. RunScanSampleList copies each row into
' _tData, prompts the user through _MNMessage, waits on _Com1 for cuvette changes and measures. It
' then deletes the rows it marked as done. StartMeasurement, HaltMeasurement and ResetScannen set
' and clear the shared busy, cancel and wait-cursor state around such runs. Smaller helpers
' compare dotted version strings, count decimals, pick number formats and start or stop a
' stopwatch object.
Imports System.Management
Imports Microsoft.Win32

Imports System.Globalization
Imports System.ComponentModel

Imports System.ServiceProcess

Imports SpreadsheetML

Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every label of scan Z from variables named "label_&lt;j&gt;_&lt;field&gt;_&lt;Z&gt;",
    ''' with j and Z formatted through CI. HasSavedPeaks is only ever set to True here, never to
    ''' False, so the caller must clear it beforehand if it needs a per-file answer. On an exception
    ''' the error is logged with Z, and labels read before the failure keep their values.
    ''' </summary>
    Private Sub ReadScanLabels(ByRef cdf As clsNetCDF, ByRef lbldimID() As Integer, ByRef HasSavedPeaks As Boolean, ByVal Z As Integer)
        Dim VariableID As Integer = 0
        Dim ld As Integer = 0
        Dim j As Integer
        Dim tmpdouble As Double = 0
        Dim tmpName As String
        Dim tmpText As String
        Dim tmpSize As Single
        Dim tmpStyle As Single
        Try
            ' A dimension ID of zero or less means the file holds no labels for this scan, so the
            ' scan's labels are left untouched.
            If lbldimID(Z) > 0 Then
                'max. Anzahl der Lables ermitteln:
                ld = cdf.CDF_GetDimLen(lbldimID(Z))

                ' Labels must already exist; a Nothing array is not created here, so nothing is
                ' read for such a scan.
                If _Scans(Z).Labels IsNot Nothing Then
                    ' The array is only grown, never shrunk. With 5 labels stored but the file
                    ' holding 3, entries 3 and 4 keep their old values.
                    If _Scans(Z).Labels.GetUpperBound(0) < ld - 1 Then
                        ReDim Preserve _Scans(Z).Labels(ld - 1)
                    End If
                    For j = 0 To ld - 1
                        VariableID = cdf.CDF_GetVarID("label_" & j.ToString(CI) & "_point_x_" & Z.ToString(CI))
                        tmpdouble = cdf.CDF_GetFloat(VariableID)
                        _Scans(Z).Labels(j).posX = tmpdouble
                        VariableID = cdf.CDF_GetVarID("label_" & j.ToString(CI) & "_point_y_" & Z.ToString(CI))
                        tmpdouble = cdf.CDF_GetFloat(VariableID)
                        _Scans(Z).Labels(j).posY = tmpdouble
                        ' The label text is read as the "label_text" attribute of the point_y
                        ' variable, not of the point_x variable.
                        _Scans(Z).Labels(j).Text = cdf.CDF_GetAttText(VariableID, "label_text")

                        'Try to get fixed x position:
                        VariableID = cdf.CDF_GetVarID("label_" & j.ToString(CI) & "_fixed_point_x_" & Z.ToString(CI))
                        ' -99 marks "no fixed position". It stays in place when the fixed_point_x
                        ' variable is not found, that is, when its ID is not positive.
                        _Scans(Z).Labels(j).FixedXPosition = -99
                        _Scans(Z).Labels(j).FixedYPosition = -99
                        If VariableID > 0 Then
                            'Get x value:
                            _Scans(Z).Labels(j).FixedXPosition = cdf.CDF_GetFloat(VariableID)
                            'Try to get y value:
                            VariableID = cdf.CDF_GetVarID("label_" & j.ToString(CI) & "_fixed_point_y_" & Z.ToString(CI))
                            If VariableID > 0 Then
                                'from Version 7 onwards: positions are now in absolute values instead of scaled values
                                _Scans(Z).Labels(j).FixedYPosition = cdf.CDF_GetFloat(VariableID)
                                ' An empty text from the point_y attribute falls back to the
                                ' "label_text" attribute of the fixed_point_y variable. This is
                                ' only tried when both fixed variables exist.
                                If _Scans(Z).Labels(j).Text = String.Empty Then
                                    _Scans(Z).Labels(j).Text = cdf.CDF_GetAttText(VariableID, "label_text")
                                End If
                            End If
                        End If


                        VariableID = cdf.CDF_GetVarID("label_" & j.ToString(CI) & "_width_" & Z.ToString(CI))
                        tmpdouble = cdf.CDF_GetFloat(VariableID)
                        _Scans(Z).Labels(j).Width = tmpdouble
                        ' The variable name is spelled "_hight_" and must match that spelling to
                        ' be found.
                        VariableID = cdf.CDF_GetVarID("label_" & j.ToString(CI) & "_hight_" & Z.ToString(CI))
                        tmpdouble = cdf.CDF_GetFloat(VariableID)
                        _Scans(Z).Labels(j).Height = tmpdouble
                        _Scans(Z).Labels(j).Index = j

                        'Font verarbeiten:
                        tmpName = "label_" & j.ToString(CI) & "_font_name_" & Z.ToString(CI)
                        ' The font name is a global attribute, read with variable ID -1. An empty
                        ' or blank name skips the size and style variables entirely.
                        tmpText = cdf.CDF_GetAttText(-1, tmpName).Trim
                        If tmpText <> String.Empty Then
                            tmpName = "label_" & j.ToString(CI) & "_font_size_" & Z.ToString(CI)
                            VariableID = cdf.CDF_GetVarID(tmpName)
                            tmpdouble = cdf.CDF_GetFloat(VariableID)
                            tmpSize = CSng(tmpdouble)

                            tmpName = "label_" & j.ToString(CI) & "_font_style_" & Z.ToString(CI)
                            VariableID = cdf.CDF_GetVarID(tmpName)
                            tmpdouble = cdf.CDF_GetFloat(VariableID)
                            tmpStyle = CSng(tmpdouble)

                            ' The stored style number is cast straight to FontStyle, so it
                            ' combines flags. For example, 3 gives Bold plus Italic.
                            _Scans(Z).Labels(j).Font = New Drawing.Font(tmpText, tmpSize, CType(tmpStyle, Drawing.FontStyle))
                            tmpSize = 0
                            tmpStyle = 0
                        Else
                            ' Labels without a stored font name get Arial 12 regular.
                            _Scans(Z).Labels(j).Font = New Drawing.Font("Arial", 12, FontStyle.Regular)
                        End If

                        tmpName = "label_" & j.ToString(CI) & "_font_color_" & Z.ToString(CI)
                        tmpText = cdf.CDF_GetAttText(-1, tmpName).Trim
                        If tmpText <> String.Empty Then
                            ' The color is looked up by its name, such as "Red". Without a stored
                            ' name the label is drawn blue.
                            _Scans(Z).Labels(j).Color = Color.FromName(tmpText)
                        Else
                            _Scans(Z).Labels(j).Color = Color.Blue
                        End If

                        tmpName = "label_" & j.ToString(CI) & "_font_orientation_" & Z.ToString(CI)
                        VariableID = cdf.CDF_GetVarID(tmpName)
                        ' Only a strictly positive stored value makes the label vertical. A value
                        ' of 0, a negative value or a missing variable leaves it horizontal.
                        If VariableID > 0 Then
                            tmpdouble = cdf.CDF_GetFloat(VariableID)
                            If tmpdouble > 0 Then
                                _Scans(Z).Labels(j).Vertical = True
                            Else
                                _Scans(Z).Labels(j).Vertical = False
                            End If
                        Else
                            _Scans(Z).Labels(j).Vertical = False
                        End If

                        tmpName = "label_" & j.ToString(CI) & "_peak_index_" & Z.ToString(CI)
                        VariableID = cdf.CDF_GetVarID(tmpName)
                        If VariableID > 0 Then
                            tmpdouble = cdf.CDF_GetFloat(VariableID)
                            _Scans(Z).Labels(j).PeakIndex = CInt(tmpdouble)

                            ' A peak index of 0 or more flags both the scan and the caller's ByRef
                            ' flag. -99 is stored when the variable is absent, and that value
                            ' never sets the flags.
                            If _Scans(Z).Labels(j).PeakIndex > -1 Then
                                _Scans(Z).HasSavedPeaks = True
                                HasSavedPeaks = True
                            End If
                        Else
                            _Scans(Z).Labels(j).PeakIndex = -99
                        End If

                        tmpName = "label_" & j.ToString(CI) & "_is_absorption_" & Z.ToString(CI)
                        VariableID = cdf.CDF_GetVarID(tmpName)
                        ' A missing "_is_absorption_" variable defaults to absorption. Only a
                        ' stored value of zero or less turns it off.
                        If VariableID > 0 Then
                            tmpdouble = cdf.CDF_GetFloat(VariableID)

                            If tmpdouble > 0 Then
                                _Scans(Z).Labels(j).MeasuredAsAbsorption = True
                            Else
                                _Scans(Z).Labels(j).MeasuredAsAbsorption = False
                            End If
                        Else
                            _Scans(Z).Labels(j).MeasuredAsAbsorption = True
                        End If

                    Next

                End If

            End If
        Catch ex As Exception
            WriteError("Sub ReadScanLabels, Z = " & Z.ToString(CI), ex)
        Finally
            ld = 0
            tmpdouble = 0
            VariableID = 0
        End Try
    End Sub

    ''' <summary>
    ''' Reads the integrals of scan Z from variables "integral_&lt;j&gt;_left_&lt;Z&gt;", "_right_"
    ''' and "_label_index_". Each float is rounded to an Integer with CInt, so 12.5 becomes 12 and
    ''' 13.5 becomes 14.
    ''' </summary>
    Private Sub ReadScanIntegrals(ByRef cdf As clsNetCDF, ByRef intdimID() As Integer, ByVal Z As Integer)
        Dim VariableID As Integer = 0
        Dim ld As Integer = 0
        Dim j As Integer
        Dim tmpdouble As Double = 0
        Try
            If intdimID(Z) > 0 Then
                'Anzahl der Integrals ermitteln:
                ld = cdf.CDF_GetDimLen(intdimID(Z))
                ' IntegralCount follows the file even when the array already holds more entries
                ' than that. Extra entries beyond the count are left as they were.
                _Scans(Z).IntegralCount = ld

                ' Like the labels, the Integrals array is only enlarged to fit the stored count.
                If _Scans(Z).Integrals.GetUpperBound(0) < ld - 1 Then
                    ReDim Preserve _Scans(Z).Integrals(ld - 1)
                End If


                For j = 0 To ld - 1
                    VariableID = cdf.CDF_GetVarID("integral_" & j.ToString(CI) & "_left_" & Z.ToString(CI))
                    tmpdouble = cdf.CDF_GetFloat(VariableID)
                    _Scans(Z).Integrals(j).Left_Index_X = CInt(tmpdouble)

                    VariableID = cdf.CDF_GetVarID("integral_" & j.ToString(CI) & "_right_" & Z.ToString(CI))
                    tmpdouble = cdf.CDF_GetFloat(VariableID)
                    _Scans(Z).Integrals(j).Right_Index_X = CInt(tmpdouble)

                    VariableID = cdf.CDF_GetVarID("integral_" & j.ToString(CI) & "_label_index_" & Z.ToString(CI))
                    tmpdouble = cdf.CDF_GetFloat(VariableID)
                    _Scans(Z).Integrals(j).Label_Index = CInt(tmpdouble)
                Next

            End If
        Catch ex As Exception
            WriteError("Sub ReadScanIntegrals, Z = " & Z.ToString(CI), ex)
        Finally
            ld = 0
            tmpdouble = 0
            VariableID = 0
        End Try
    End Sub

    ''' <summary>
    ''' Measures every row of the sample list in order. Row 0 runs ScanAusloesen and a calibration
    ''' wait. Each later row prompts for its sample, waits for the cuvette, measures through
    ''' Scan_Probe_Messen and waits again for recalibration. Any device error or failed wait exits
    ''' the method early and leaves the table as it is.
    ''' </summary>
    Private Sub RunScanSampleList()
        Dim SampleData As DataTable = Batch_List.Tables(0)
        Dim drDel As DataRow
        Dim MeasCheck() As Boolean
        ' MaxIndex is fixed before the loop, so the loop and MeasCheck cover exactly the rows
        ' present at the start. An empty table gives -1, and both loops are then skipped.
        Dim MaxIndex As Integer = SampleData.Rows.Count - 1
        ReDim MeasCheck(MaxIndex)
        drDel = Nothing
        Try
            Dim L As String = String.Empty
            Dim iCheck As Integer 'MeasCheck index
            Dim iRow As Integer 'RowIndex
            Dim i As Integer
            ' The cancel flag is cleared first, so a cancel from an earlier run cannot stop this
            ' list at once.
            _Software.Abbrechen = False
            For iCheck = 0 To MaxIndex
                MeasCheck(iCheck) = False
            Next
            _Software.ScanSampleListIsRunning = True
            For iRow = 0 To MaxIndex
                If iRow > 0 Then
                    ' From the second row on, the title of scan 0 becomes the general experiment
                    ' title.
                    _tData.GeneralExperimentTitle = _Scans(0).ExperimentTitle
                End If
                _tData.ExperimentTitle = SampleData.Rows(iRow).Item(1).ToString
                ' The dilution column holds a Double, and CInt rounds it to even at .5. For
                ' example, 2.5 becomes 2 and 3.5 becomes 4.
                _tData.ScanVerduennungsfaktor = CInt(SampleData.Rows(iRow).Item(2))
                If SampleData.Rows(iRow).Item(3).ToString <> String.Empty Then
                    ' Each row's sample gets that row's comment.
                    _tData.SampleComments = SampleData.Rows(iRow).Item(3).ToString
                Else
                    _tData.SampleComments = String.Empty
                End If
                ' SampleID falls back first to SampleName and then to the row title. SampleName
                ' falls back to the title. With both empty and the title "A", both become "A".
                ' Nothing here clears them, so values from an earlier row are kept.
                If _tData.SampleID = String.Empty Then
                    _tData.SampleID = _tData.SampleName
                End If
                If _tData.SampleID = String.Empty Then
                    _tData.SampleID = _tData.ExperimentTitle
                End If
                If _tData.SampleName = String.Empty Then
                    _tData.SampleName = _tData.ExperimentTitle
                End If
                If iRow = 0 Then
                    'Wenn Blank Abgleich vorher nicht gemacht wurde, wird er jetzt direkt mitgemacht
                    ScanAusloesen()
                    'Bitte Probe entfernen!
                    L = _lang.GetLangVal("General", "ProbeEntfernen")
                    ' Moving SelectionStart to the end scrolls the message box to its last line.
                    _MNMessage.txtLabel.Text = L
                    _MNMessage.txtLabel.SelectionStart = _MNMessage.txtLabel.Text.Length
                    _MNMessage.Text = _lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Media.SystemSounds.Asterisk.Play()
                    ' Show does not block, so this cancel check only sees a cancel that was set
                    ' before the message appeared.
                    _MNMessage.Show()
                    _MNMessage.BringToFront()
                    If _Software.Abbrechen Then
                        ResetScannen()
                        Exit Sub
                    End If

                    'Bitte warten ... Photometer kalibrieren ...
                    L = _Com1.WaitForCuvette(True, False)
                    ' As for the later rows a device error or a failed wait ends the list; a
                    ' cancel goes on to the Exit For below.
                    If Not _Com1.Status Then
                        ' A failed device status is reported and the run stops before the returned
                        ' text is looked at.
                        ShowPhotometerError()
                        ResetScannen()
                        HaltMeasurement(True)
                        Exit Sub
                    End If
                    If L <> "OK" And Not _Software.Abbrechen Then
                        ResetScannen()
                        HaltMeasurement(True)
                        Exit Sub
                    End If
                End If
                If iRow > 0 Then
                    'Probe wechseln
                    L = _lang.GetLangVal("frmUVIS", "MessageBox SampleKuvette")
                    L = L & vbNewLine & _tData.ExperimentTitle
                    _MNMessage.txtLabel.Text = L & vbNewLine
                    ' The prompt for each later row lists the sample's title followed by the
                    ' remark in column 3.
                    _MNMessage.txtLabel.Text &= SampleData.Rows(iRow).Item(3).ToString
                    _MNMessage.txtLabel.SelectionStart = _MNMessage.txtLabel.Text.Length
                    _MNMessage.Text = _lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Media.SystemSounds.Asterisk.Play()
                    _MNMessage.Show()
                    _MNMessage.BringToFront()
                    'Bitte Küvette mit Probe auf Position 2 stellen
                    L = _Com1.WaitForCuvette(False, False)
                    ' Here any result other than "OK" ends the run, including the result of a
                    ' cancel.
                    If L <> "OK" Then
                        ResetScannen()
                        HaltMeasurement(True)
                        Exit Sub
                    End If
                    _MNMessage.Hide()

                    ' Only rows after the first get this sample measurement. Row 0 goes through
                    ' ScanAusloesen above instead.
                    Scan_Probe_Messen()

                    'Bitte Probe entfernen!
                    L = _lang.GetLangVal("General", "ProbeEntfernen")
                    _MNMessage.txtLabel.Text = L
                    _MNMessage.txtLabel.SelectionStart = _MNMessage.txtLabel.Text.Length
                    _MNMessage.Text = _lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Media.SystemSounds.Asterisk.Play()
                    _MNMessage.Show()
                    _MNMessage.BringToFront()
                    If _Software.Abbrechen Then
                        ResetScannen()
                        Exit Sub
                    End If

                    'Bitte warten ... Photometer kalibrieren ...
                    L = _Com1.WaitForCuvette(True, False)
                    If Not _Com1.Status Then
                        ShowPhotometerError()
                        ResetScannen()
                        HaltMeasurement(True)
                        Exit Sub
                    End If
                    ' After the recalibration wait a cancel ends the run at once. For row 0, a
                    ' cancel instead goes on to be marked as measured.
                    If _Software.Abbrechen Then
                        ResetScannen()
                        HaltMeasurement(True)
                        Exit Sub
                    End If
                    If L <> "OK" Then
                        ResetScannen()
                        HaltMeasurement(True)
                        Exit Sub
                    End If
                    _MNMessage.Hide()
                End If
                ' A row is marked done only after all of its steps have passed. The rows marked
                ' here are the ones removed after the loop.
                MeasCheck(iRow) = True

                If _Software.Abbrechen Then
                    Exit For
                End If
            Next
            ' Only a finished loop or Exit For reaches here. The early Exit Sub paths leave the
            ' table unchanged.
            Application.UseWaitCursor = False
            ' HaltMeasurement is called without sound and clears the cancel and busy flags for the
            ' rest of the program.
            HaltMeasurement(False)

            'Alle vorhandene Zeilen entfernen und neu bestücken
            For i = SampleData.Rows.Count - 1 To 0 Step -1
                ' Rows are removed from the highest index down, so each remaining lower index
                ' still matches its MeasCheck entry. For example, with 4 rows and a cancel during
                ' the first calibration, only row 0 is marked, and rows 1 to 3 stay in the list.
                drDel = SampleData.Rows(i)
                If MeasCheck(i) Then
                    SampleData.Rows.Remove(drDel)
                End If
            Next
            ' Once the list has been handled, UseList is cleared.
            _tData.UseList = False

        Catch ex As Exception
            WriteError("Sub RunSampleList", ex)
        Finally
            ' The running flag is cleared on every path, including the early Exit Sub returns and
            ' logged exceptions.
            _Software.ScanSampleListIsRunning = False
            SampleData = Nothing
            MaxIndex = 0
            drDel = Nothing
            MeasCheck = Nothing
            Erase MeasCheck
        End Try

    End Sub
    ''' <summary>
    ''' Maps a count of decimals to a .NET format string; for example, 3 gives "0.000". Values
    ''' outside 0 to 4, including negative ones, fall back to two decimals.
    ''' </summary>
    Friend Shared Function GetDecimalFormat(ByVal I As Integer) As String
        Select Case I
            Case 0
                Return "0"
            Case 1
                Return "0.0"
            Case 2
                Return "0.00"
            Case 3
                Return "0.000"
            Case 4
                Return "0.0000"
            Case Else
                Return "0.00"
        End Select
    End Function

    Private Function IstNeuer(ByVal InternetVersion As String, ByVal ApplicationVersion As String) As Boolean
        'Vergleiche, ob das Internet version größer ist, als die Applictaion Version
        Try
            Dim IV() As Integer = GetIntVersion(InternetVersion)
            Dim AV() As Integer = GetIntVersion(ApplicationVersion)
            ' An upper bound below 3 means fewer than four parts. GetIntVersion's error result of
            ' four -99 values passes this check and then compares as lowest.
            If IV.GetUpperBound(0) < 3 Then
                Return False
            End If
            If AV.GetUpperBound(0) < 3 Then
                Return False
            End If

            If IV(0) < AV(0) Then
                'Nur Version kleiner
                Return False
            End If
            If IV(0) > AV(0) Then
                'Version ist neuer
                Return True
            End If
            If IV(1) < AV(1) Then
                'Nur Version kleiner
                Return False
            End If
            If IV(1) > AV(1) Then
                'Version ist neuer
                Return True
            End If

            If IV(2) < AV(2) Then
                Return False
            End If
            If IV(2) > AV(2) Then
                Return True
            End If

            If IV(3) < AV(3) Then
                Return False
            End If
            If IV(3) > AV(3) Then
                Return True
            End If

        Catch ex As Exception
            WriteError("Function IstNeuer, InternetVersion = " & InternetVersion &
                       ", ApplicationVersion = " & ApplicationVersion, ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Splits a version string at dots and converts each part with Val, which reads leading digits
    ''' and ignores the rest. For example, "7.2b.0.11" gives {7, 2, 0, 11}, and an empty part gives
    ''' 0. The array has one entry per dot-separated part.
    ''' </summary>
    Private Function GetIntVersion(ByVal Version As String) As Integer()
        Dim VersionNumbers() As String = Version.Split(CChar("."))
        Dim Version_i(VersionNumbers.GetUpperBound(0)) As Integer
        Version_i.Initialize()
        Try
            Dim i As Integer

            For i = 0 To VersionNumbers.GetUpperBound(0)
                Version_i(i) = CInt(Val(VersionNumbers(i)))
            Next
            Return Version_i
        Catch ex As Exception
            WriteError("Function GetIntVersion, Version = " & Version, ex)
            ' Four -99 entries are returned on error, so callers that need four parts can still
            ' index every one of them.
            Return New Integer() {-99, -99, -99, -99}
        Finally
            VersionNumbers = Nothing
            VersionNumbers = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each call creates a new stopwatch and replaces the reference in StopUhr. This overload also
    ''' passes a duration in seconds, while the other passes only the image.
    ''' </summary>
    Friend Sub StopUhrStarten(ByVal Image As Integer, ByVal Sekunden As Double)
        StopUhr = New clsStopwatch2(Image, Sekunden)
        StopUhr.SetMyParent = Me
        StopUhr.StartWatch()
    End Sub
    Friend Sub StopUhrStarten(ByVal Image As Integer)
        StopUhr = New clsStopwatch2(Image)
        StopUhr.SetMyParent = Me
        StopUhr.StartWatch()
    End Sub
    Friend Sub StopUhrBeenden()
        ' Stopping is skipped when no stopwatch has been created or when it is already disposed,
        ' so calling this method twice does no harm.
        If StopUhr IsNot Nothing Then
            If Not StopUhr.IsDisposed Then
                StopUhr.StopWatch()
            End If
        End If

    End Sub

    Friend Sub ResetErrorNumbers()
        _Software.ErrorNumber = 0
        _Software.MessageNumber = 0
    End Sub

    ''' <summary>
    ''' Counts the digits after the decimal separator, after removing "&lt;" and "&gt;" and treating
    ''' a comma as a point. For example, " &lt;1,25 " becomes "1.25", with length 4 and the point at
    ''' 1, so 4 - 1 - 1 = 2. A value with no separator gives 0, and an exception gives 1.
    ''' </summary>
    Friend Function GetDecimals(ByVal Wert As String) As Integer
        Try
            Wert = Wert.Replace("<", String.Empty)
            Wert = Wert.Replace(">", String.Empty)
            Wert = Wert.Replace(",", ".")
            Wert = Wert.Trim
            Dim i As Integer = Wert.Length
            Dim ii As Integer = Wert.IndexOf(".", StringComparison.Ordinal)
            If ii < 0 Then Return 0
            Return (i - ii) - 1
        Catch ex As Exception
            WriteError("Function GetDecimals, Wert = " & Wert, ex)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Sets only the Caption of each column, so the column names given in SetBatchList stay the
    ''' same and access by index keeps working. Column 1 shows "Probe / Bezeichnung", although its
    ''' name uses only "Probe".
    ''' </summary>
    Private Sub SetBatchListCaptions()
        Try
            If BatchList.Tables(0) IsNot Nothing Then
                BatchList.Tables(0).Columns(0).Caption = "Index"
                BatchList.Tables(0).Columns(1).Caption = _lang.GetLangVal("General", "Probe") & " / " & _lang.GetLangVal("General", "Bezeichnung")
                BatchList.Tables(0).Columns(2).Caption = _lang.GetLangVal("Photometer", "Verdünnung") & " 1 + X"
                BatchList.Tables(0).Columns(3).Caption = _lang.GetLangVal("Photometer", "Bemerkung")
                BatchList.Tables(0).Columns(4).Caption = _lang.GetLangVal("frmBier", "Standard")
                BatchList.Tables(0).Columns(5).Caption = _lang.GetLangVal("PR", "Sollwert") '"Set Target"
                BatchList.Tables(0).Columns(6).Caption = _lang.GetLangVal("PR", "Toleranz") '"Set Tolerance"
                BatchList.Tables(0).Columns(7).Caption = "Sampler Pos."
            End If
        Catch ex As Exception
            WriteError("Sub SetBatchListCaptions", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new DataSet with a single table of eight columns in a fixed order: index, sample,
    ''' dilution, remark, standard, target, tolerance and sampler position. RunScanSampleList
    ''' depends on this order when it reads columns 1 to 3 by index. L(1) is fetched but does not
    ''' name any column.
    ''' </summary>
    Private Sub SetBatchList()
        Dim L(6) As String
        Try
            'english: Remark, Comments, Sample ID, Dilution (volume of the sample / Total volume), Standard, Exp-Nr, Set Target , Set Tolerance
            'deutsch: Bemerkung, Comments, Probennummer, Verdünnung (Volumen der Probe / Gesamtvolumen), Standardprobe , Exp-Nr, Sollwert , Toleranz
            'italiano:            Comments, Sample-ID   , Diluzione (Volume del campione / Volume totale)   Exp-No
            'francais:            Comments, Sample-ID   , Dilution (Volume de l''échantillon / Volume total)
            L(0) = _lang.GetLangVal("Photometer", "Bemerkung")
            L(1) = _lang.GetLangVal("General", "Bezeichnung")
            L(2) = _lang.GetLangVal("General", "Probe")
            L(3) = _lang.GetLangVal("Photometer", "Verdünnung") & " 1 + X"
            L(4) = _lang.GetLangVal("frmBier", "Standard") '"Standard"
            L(5) = _lang.GetLangVal("PR", "Sollwert") '"Set Target"
            L(6) = _lang.GetLangVal("PR", "Toleranz") ' "Set Tolerance"
            BatchList = New DataSet()
            Batch_List.Locale = CI
            'Neue Tabelle erzeugen, in der die Rückstellmuster behandelt werden
            BatchList.Clear()
            '******************************************************************************************
            BatchListTable = New DataTable()
            BatchListTable.Locale = CI
            BatchListTable.Clear()
            BatchListTable.Columns.Add("Index", System.Type.GetType("System.Int32"))
            BatchListTable.Columns.Add(L(2), System.Type.GetType("System.String"))
            BatchListTable.Columns.Add(L(3), System.Type.GetType("System.Double"))
            BatchListTable.Columns.Add(L(0), System.Type.GetType("System.String"))
            BatchListTable.Columns.Add(L(4), System.Type.GetType("System.Boolean"))
            BatchListTable.Columns.Add(L(5), System.Type.GetType("System.Double"))
            BatchListTable.Columns.Add(L(6), System.Type.GetType("System.Double"))
            BatchListTable.Columns.Add("Sampler Pos.", System.Type.GetType("System.String"))
            BatchListTable.Columns(0).AllowDBNull = False
            ' The index column numbers new rows 0, 1, 2 and so on. Its counter is not reset when
            ' rows are removed later.
            BatchListTable.Columns(0).AutoIncrement = True
            BatchListTable.Columns(0).AutoIncrementSeed = 0
            BatchListTable.Columns(0).AutoIncrementStep = 1
            BatchListTable.Columns(1).AllowDBNull = False
            BatchListTable.Columns(2).AllowDBNull = False
            BatchListTable.Columns(3).AllowDBNull = True
            BatchListTable.Columns(4).AllowDBNull = False
            ' The standard flag defaults to False, and target and tolerance default to 0, so a new
            ' row satisfies their not-null rules without input.
            BatchListTable.Columns(4).DefaultValue = False
            BatchListTable.Columns(5).AllowDBNull = False
            BatchListTable.Columns(5).DefaultValue = 0
            BatchListTable.Columns(6).AllowDBNull = False
            BatchListTable.Columns(6).DefaultValue = 0
            BatchListTable.Columns(7).AllowDBNull = True
            BatchList.Tables.Add(BatchListTable)
            SetBatchListCaptions()
        Catch ex As Exception
            WriteError("Sub SetBatchList", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Begins a measurement by showing the wait cursor, clearing cancel and out-of-range, and
    ''' marking the software busy. HaltMeasurement undoes each of these.
    ''' </summary>
    Friend Sub StartMeasurement()
        Application.UseWaitCursor = True
        _Software.Abbrechen = False
        _Software.IsBusy = True
        _Geraet.OutOfRange = False
    End Sub
    Friend Sub HaltMeasurement(ByVal PlaySound As Boolean)
        If PlaySound Then System.Media.SystemSounds.Asterisk.Play()
        Application.UseWaitCursor = False
        _Software.Abbrechen = False
        _Software.IsBusy = False
        _Geraet.OutOfRange = False

    End Sub
    ''' <summary>
    ''' Always plays a sound, re-enables the scan menu and the busy state. It re-enables the rescan
    ''' button of an open scan window only when no lamp test is running.
    ''' </summary>
    Private Sub ResetScannen()
        System.Media.SystemSounds.Asterisk.Play()
        mnScannen.Enabled = True
        _Software.IsBusy = False
        _Software.Abbrechen = False
        If _Scan_Fenster IsNot Nothing Then
            If Not _Scan_Fenster.IsDisposed AndAlso Not _Geraet.IstLampentest Then
                _Scan_Fenster.cmdNeuScannen.Enabled = True
            End If
        End If
        Application.UseWaitCursor = False
    End Sub


End Class
