' Loads a stored calibration point set from an XML file into the statistics form. OpenXMLText
' reads the file into a DataSet through the parent's writer and then deletes the file. It copies
' the single `_HEADER` row into the form's controls and into `_Ersteller`, and rejects files whose
' cuvette field marks them as unusable. Only when the header passes does it copy the `_VALUES`
' rows into the table and trigger a recalculation. GetDateFromFile and GetTimeFromFile format the
' file's creation stamp; it is the fallback when the header carries no creation date or time.
Imports System.Data
Imports System.Xml

Imports System.Globalization.CultureInfo
Imports System.IO

Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creator record of a loaded file, with every part kept as a string. OpenXMLText fills it from
    ''' the header columns or, where a column is absent, from the file stamp and the current user.
    ''' </summary>
    Friend Structure Erstellt
        Dim Name As String
        Dim Photometer As String
        Dim CreationDate As String
        Dim CreationTime As String
    End Structure

    ''' <summary>
    ''' Returns True only when the header was read, passed the cuvette check and all points were
    ''' copied. Any exception, or a rejected cuvette value, yields False; controls already changed
    ''' by then stay changed.
    ''' </summary>
    Private Function OpenXMLText(ByVal tmpPfad As String) As Boolean
        ' ##############################################################################################################
        Dim tmpInfo As String = String.Empty
        Dim tmpErfolgreich As Boolean = True
        Dim tmpLineCount As Integer
        Dim tmpXWert As Double = 0R
        Dim tmpYWert As Double = 0R
        Dim tmpUsed As Integer = 0
        Dim tmpRow As DataRow = Nothing
        Dim I As Integer
        Dim tmpAnzahl As Integer = 0
        Dim tmpWelle As String = String.Empty
        Dim tmpUnit As String = String.Empty
        Dim tmpRegression As Integer = 0
        Dim tmpKüvette As Integer = 0
        Dim tmpBlind As String = String.Empty
        ' ##############################################################################################################
        Try
            ' The windows-1252 encoding is handed to the reader, so the file is decoded with that
            ' code page.
            Dim tmpEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
            tmpUnit = Get_Text_Unit(tmpUnit)

            Using tmpDS As New DataSet
                tmpDS.Locale = CI

                ' #### Daten aus XML lesen
                MyParent._Writer.Reset_XML_Counter()
                ' The counter is reset before each read, so the read always starts from a cleared
                ' counter.
                MyParent._Writer.DS_Read_XML(tmpPfad, tmpDS, tmpEncoding)
                ' ################################################################################
                ' #### temporäre Datei löschen
                Dim tmpFileDate As String = GetDateFromFile(tmpPfad)
                Dim tmpFileTime As String = GetTimeFromFile(tmpPfad)
                System.IO.File.Delete(tmpPfad)
                ' ################################################################################

                ' ################################################################################
                ' #### HEADER aus XML auslesen und testen, ob es der richtige Datentyp ist.
                Using MyDatatable As DataTable = tmpDS.Tables("_HEADER")
                    MyDatatable.Locale = CI
                    ' The header must have at least one row. An empty table throws here, which the
                    ' Catch turns into a False result.
                    tmpRow = MyDatatable.Rows(0)

                    ' METHOD_NAME and REMARC are optional; a missing column clears the text box
                    ' instead of leaving the previous file's text.
                    If MyDatatable.Columns.Contains("METHOD_NAME") Then
                        txtMethodenName.Text = tmpRow("METHOD_NAME").ToString.Trim
                    Else
                        txtMethodenName.Text = String.Empty
                    End If

                    If MyDatatable.Columns.Contains("REMARC") Then
                        txtBemerkung.Text = tmpRow("REMARC").ToString.Trim
                    Else
                        txtBemerkung.Text = String.Empty
                    End If

                    ' ### ERSTELLT VON
                    If MyDatatable.Columns.Contains("CREATION_DATE") Then
                        ' Each creator field falls back separately, so a file with CREATION_DATE
                        ' but no CREATION_TIME mixes the header date with the file's own time.
                        _Ersteller.CreationDate = tmpRow("CREATION_DATE").ToString.Trim
                    Else
                        _Ersteller.CreationDate = tmpFileDate
                    End If
                    If MyDatatable.Columns.Contains("CREATION_TIME") Then
                        _Ersteller.CreationTime = tmpRow("CREATION_TIME").ToString.Trim
                    Else
                        _Ersteller.CreationTime = tmpFileTime
                    End If
                    If MyDatatable.Columns.Contains("CREATED_BY") Then
                        _Ersteller.Name = tmpRow("CREATED_BY").ToString.Trim
                    Else
                        _Ersteller.Name = MyParent._MN_User.User_Name
                    End If
                    If MyDatatable.Columns.Contains("SERIAL_NO") Then
                        _Ersteller.Photometer = tmpRow("SERIAL_NO").ToString.Trim
                    Else
                        _Ersteller.Photometer = String.Empty
                    End If

                    ' ### SPEICHERN ALS SIMULATION
                    If MyDatatable.Columns.Contains("IS_SIMULATION") Then
                        ' CBool on the raw cell throws for text it cannot convert, ending the load
                        ' with False.
                        chkSimulation.Checked = CBool(tmpRow("IS_SIMULATION"))
                    Else
                        chkSimulation.Checked = False
                    End If

                    ' ### ANZAHL DER MESSPUNKTE
                    tmpAnzahl = CInt(Val(tmpRow("POINT_COUNT").ToString.Trim))
                    ' ### WELLENLÄNGE
                    tmpWelle = tmpRow("WAVE_LENGTH").ToString.Trim
                    ' ### UNIT
                    tmpUnit = tmpRow("UNIT").ToString.Trim
                    ' The unit read from the header is normalised again, replacing the value set
                    ' before the read.
                    tmpUnit = Get_Text_Unit(tmpUnit)

                    ' ### REGRESSION
                    tmpRegression = CInt(Val(tmpRow("REGRESSION").ToString.Trim))
                    ' ### CUVETTE
                    tmpKüvette = CInt(Val(tmpRow("CUVETTE").ToString.Trim))
                    ' ### BLIND VALUE
                    tmpBlind = tmpRow("BLIND_VALUE").ToString.Trim

                    ' #### WERTE AN CONTROLLS UEBERGEBEN
                    If lstAnzahl.SelectedIndex = tmpAnzahl - 5 Then
                        FillTable()
                        Grid1.Rows(0).Cells(2).Value = String.Empty
                    Else
                        lstAnzahl.SelectedIndex = tmpAnzahl - 5
                    End If
                    ' The comparison is case-sensitive: only "TRUE" selects blind, while "True" or
                    ' empty selects water.
                    If tmpBlind = "TRUE" Then
                        optBlind.Checked = True
                    Else
                        optWater.Checked = True
                    End If
                    lstEinheit.Text = tmpUnit
                    lstWellenlänge.Text = tmpWelle
                    ' -9999 in CUVETTE marks a file without a cuvette value: the first cuvette
                    ' entry is selected and NoCuvTest is raised. Any other value is used directly
                    ' as the list index, so an out-of-range value throws.
                    If tmpKüvette = -9999 Then
                        lstKüvette.SelectedIndex = 0
                        NoCuvTest = True
                    Else
                        lstKüvette.SelectedIndex = tmpKüvette
                        NoCuvTest = False
                    End If
                    ' A file without a cuvette value is refused unless IstZweiNull is set. The
                    ' message is shown and the points are never loaded.
                    If NoCuvTest = True And IstZweiNull = False Then
                        System.Media.SystemSounds.Hand.Play()
                        tmpInfo = MyParent._lang.GetLangVal("frmStatistik", "WrongVersion")
                        MessageBox.Show(tmpInfo,
                                        MyParent._lang.GetLangVal("General", "MessageBox Fehler"),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)

                        tmpErfolgreich = False
                    End If
                End Using

                ' Points are copied only after the header has been accepted.
                If tmpErfolgreich = True Then
                    ' ################################################################################
                    ' #### Punkte aus XML lesen
                    Using MyDatatable As DataTable = tmpDS.Tables("_VALUES")
                        ' ### Grid1 leeren
                        dt.Rows.Clear()

                        ' ### Werte nach Grid1 kopieren
                        For tmpLineCount = 0 To tmpAnzahl - 1
                            tmpRow = MyDatatable.Rows(tmpLineCount)
                            tmpXWert = Val(tmpRow("X_VALUE").ToString.Trim)
                            tmpYWert = Val(tmpRow("Y_VALUE").ToString.Trim)
                            If MyDatatable.Columns.Contains("USED") Then
                                ' A missing USED column counts every point as used. Any value
                                ' above zero marks a point as used, while "0" or a negative value
                                ' leaves it unused.
                                tmpUsed = CInt(Val(tmpRow("USED")))
                            Else
                                tmpUsed = 1
                            End If

                            dr = dt.NewRow
                            dr.Item(0) = tmpLineCount + 1
                            ' X is rounded to three decimals, so 1.23456 becomes "1.235"; Y keeps
                            ' the general format with no rounding.
                            dr.Item(1) = tmpXWert.ToString("#0.000", CI)
                            dr.Item(2) = tmpYWert.ToString(CI)
                            If tmpUsed > 0 Then
                                dr.Item(3) = True
                            Else
                                dr.Item(3) = False
                            End If
                            dt.Rows.Add(dr)
                        Next
                        ' Both flags are set after all rows exist and before NeuBerechnen runs on
                        ' them.
                        TableIsFilled = True
                        TableIsFixed = True

                        ' #### Controlls updaten
                        lstReg.SelectedIndex = tmpRegression
                        NeuBerechnen()


                        ' ### Options Buttons aktivieren
                        cmdSpeichern.Enabled = True

                        SavedAsFile = True
                    End Using
                    ' ################################################################################
                End If
            End Using
            ' ################################################################################

        Catch ex As Exception
            ' The path goes into the log because the file itself has been deleted by this point.
            WriteError("Function OpenXMLText, tmpPfad = " & tmpPfad, ex)
            tmpErfolgreich = False
        Finally
            ' Only locals are cleared here. tmpErfolgreich is left alone, so the result survives
            ' the Finally block.
            tmpInfo = String.Empty
            tmpWelle = String.Empty
            tmpUnit = String.Empty
            tmpBlind = String.Empty
            tmpInfo = Nothing
            tmpWelle = Nothing
            tmpUnit = Nothing
            tmpBlind = Nothing
            tmpXWert = 0R
            tmpYWert = 0R
            tmpUsed = 0
            tmpRow = Nothing
            tmpAnzahl = 0
            tmpRegression = 0
            tmpKüvette = 0
        End Try
        Return tmpErfolgreich
        ' ##############################################################################################################
    End Function
    ''' <summary>
    ''' Formats the file's creation timestamp with the software's date format. Any exception is
    ''' logged and yields an empty string, which then becomes the creation date in the header
    ''' fallback.
    ''' </summary>
    Private Function GetDateFromFile(ByVal Path As String) As String
        ' ##############################################################################################################
        Dim tmpDateString As String = String.Empty
        Dim tmpFileInfo As System.IO.FileInfo = Nothing
        ' ##############################################################################################################
        Try
            tmpFileInfo = New System.IO.FileInfo(Path)
            tmpDateString = Format(tmpFileInfo.CreationTime, MyParent._Software.DateFormat)

        Catch ex As Exception
            WriteError("Function GetDateFromFile, Path = " & Path, ex)
            tmpDateString = String.Empty
        Finally
            tmpFileInfo = Nothing
        End Try
        Return tmpDateString
        ' ##############################################################################################################
    End Function
    ''' <summary>
    ''' Same as GetDateFromFile but uses the time format; an empty string on error becomes the
    ''' fallback creation time.
    ''' </summary>
    Private Function GetTimeFromFile(ByVal Path As String) As String
        ' ##############################################################################################################
        Dim tmpTimeString As String = String.Empty
        Dim tmpFileInfo As System.IO.FileInfo = Nothing
        ' ##############################################################################################################
        Try
            tmpFileInfo = New System.IO.FileInfo(Path)
            tmpTimeString = Format(tmpFileInfo.CreationTime, MyParent._Software.TimeFormat)
        Catch ex As Exception
            WriteError("Function GetTimeFromFile, Path = " & Path, ex)
            tmpTimeString = String.Empty
        Finally
            tmpFileInfo = Nothing
        End Try
        Return tmpTimeString
        ' ##############################################################################################################
    End Function
End Class
