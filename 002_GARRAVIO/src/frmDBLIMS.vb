' Moves the LIMS export settings between the parent window's _LIMS object and this dialog's
' controls and two field grids. SetSettings fills the checkboxes, lists, text boxes, the
' standard-field table dtLIMS1 and the extra-field table dtLIMS2 from _LIMS, and counts the sent
' standard fields into AnzahlFelder. SaveSettings reads the same controls and tables back into
' _LIMS, logs every value, saves the alternative places table when it changed and, unless export
' is off, asks the parent to build its LIMS writer. While the user edits, the GridLIMS1 cell
' handler checks the cell, keeps AnzahlFelder in step with the send flags and calls
' ActualizeDataGrids, which renumbers field positions in both tables. SetGridLims2 and
' ClearGridLims2 rebuild or empty the extra-field table, and SetGridLims2 starts its positions
' after AnzahlFelder.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Partial Friend Class frmDBLIMS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when every value was copied and the writer step ran, and False after any
    ''' exception, which is logged through WriteError. The log text is collected in Message and
    ''' written once near the end, so a failure part-way writes no log entry, while the _LIMS fields
    ''' already set before it keep their new values.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Dim Message As New System.Text.StringBuilder(5000)
        Try
            Dim gridDataAnzahl As Integer
            Dim DR As DataRow
            Dim x As Integer
            Dim i As Integer

            Try

                Application.UseWaitCursor = True
                Dim fParent As frmUVIS = MyParent

                ' The checks run in a fixed order and each one overwrites Type, so if several
                ' boxes were checked the last checked one in this list wins; if none is checked,
                ' Type keeps its earlier value.
                If chkUseNothing.Checked Then
                    fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing
                End If
                If chkUseFile.Checked Then
                    fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.file
                End If
                If chkUseCOM.Checked Then
                    fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.COM
                End If
                If chkUseTCPIP.Checked Then
                    fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.TCP_IP
                End If
                If chkUseDataBase.Checked Then
                    fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.database
                End If
                If chkUseAcron.Checked Then
                    fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.Acron
                End If

                Message.Append("USER = " & MyParent._MN_User.User_Name + vbCrLf)
                Message.Append("LIMS.Type = " & fParent._LIMS.Type.ToString(CI) + vbCrLf)

                ' These four settings are stored as list positions, not as characters, so
                ' SetSettings can select the same items again only while the order of the list
                ' items stays the same.
                fParent._LIMS.StartChar = lstStartzeichen.SelectedIndex
                fParent._LIMS.SepChar = lstTrennzeichen.SelectedIndex
                fParent._LIMS.EndChar = lstEndezeichen.SelectedIndex
                fParent._LIMS.LineEnd = lstZeilenende.SelectedIndex

                Message.Append("LIMS.StartChar = " & lstStartzeichen.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.SepChar = " & lstTrennzeichen.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.EndChar = " & lstEndezeichen.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.LineEnd = " & lstZeilenende.SelectedIndex.ToString(CI) + vbCrLf)

                ' Index 0 maps to a point and any other index, including -1 when nothing is
                ' selected, maps to a comma; SetSettings reverses this by testing for a point.
                If lstDezimaltrenner.SelectedIndex = 0 Then
                    fParent._LIMS.Dezimaltrennzeichen = "."
                Else
                    fParent._LIMS.Dezimaltrennzeichen = ","
                End If

                ' CheckSum itself is only logged here, never changed. rbtVorEnde gives position 0
                ' and rbtNachEnde gives 1; with neither checked the stored position stays as it
                ' was.
                Message.Append("LIMS.CheckSum = " & fParent._LIMS.CheckSum.ToString & vbCrLf)
                If rbtVorEnde.Checked = True Then
                    fParent._LIMS.CheckSumPos = 0
                End If
                If rbtNachEnde.Checked = True Then
                    fParent._LIMS.CheckSumPos = 1
                End If

                Message.Append("LIMS.CheckSumPos = " & fParent._LIMS.CheckSumPos.ToString(CI) + vbCrLf)


                fParent._LIMS.Server = txtServer.Text
                ' The Acron mode takes its path from the second path box and leaves TimerInterval
                ' and MaximumWaitTime as they were; every other mode uses the first path box and
                ' also updates both timing values.
                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.Acron Then
                    fParent._LIMS.FilePath = txtDateiPfad2.Text
                Else
                    fParent._LIMS.FilePath = txtDateipfad.Text
                    ' The box holds seconds and the setting holds milliseconds: Val reads the
                    ' leading number, so "2.5" gives 2500 and text with no leading number gives 0,
                    ' and CInt rounds any fraction of a millisecond.
                    fParent._LIMS.TimerInterval = CInt(Val(Me.txtTimerInterval.Text.Trim) * 1000)

                    ' Wait times outside 1 to 60 are replaced by 4 and the box is corrected to
                    ' match, so "0", "75" or non-numeric text all store 4, while "4.6" is first
                    ' rounded to 5 and kept.
                    Dim waittime As Integer = CInt(Val(txtMaximumWaitTime.Text.Trim))
                    If waittime < 1 Or waittime > 60 Then
                        waittime = 4
                        txtMaximumWaitTime.Text = "4"
                    End If
                    fParent._LIMS.MaximumWaitTime = waittime
                End If

                fParent._LIMS.FileName = txtDateiname.Text

                Message.Append("LIMS.Server = " & txtServer.Text + vbCrLf)
                Message.Append("LIMS.FileName = " & txtDateiname.Text + vbCrLf)
                Message.Append("LIMS.FilePath = " & txtDateipfad.Text + vbCrLf)

                ' Serial settings are stored as list positions like the framing characters, and
                ' only the COM port is logged by its displayed text. The TCP port goes through
                ' Val, so an empty or non-numeric box stores 0.
                fParent._LIMS.COMPort = lstCOMPort.SelectedIndex
                fParent._LIMS.Baud = lstBaudrate.SelectedIndex
                fParent._LIMS.DBits = lstDatenbits.SelectedIndex
                fParent._LIMS.SBits = lstStopbits.SelectedIndex
                fParent._LIMS.Parity = lstParitaet.SelectedIndex
                fParent._LIMS.HandShake = lstHandshake.SelectedIndex
                fParent._LIMS.TCP_Port = CInt(Val(Me.txtTCP_Port.Text.Trim))

                Message.Append("LIMS.COMPort = " & lstCOMPort.Text + vbCrLf)
                Message.Append("LIMS.Baud = " & lstBaudrate.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.DBits = " & lstDatenbits.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.SBits = " & lstStopbits.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.Parity = " & lstParitaet.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.HandShake = " & lstHandshake.SelectedIndex.ToString(CI) + vbCrLf)
                Message.Append("LIMS.TCP_Port = " & fParent._LIMS.TCP_Port.ToString(CI) + vbCrLf)


                ' Each checkbox below is copied straight into its _LIMS flag and logged;
                ' SendSingleDataRows appears in the log under the label SendDataComplete, so
                ' search the log by that name.
                fParent._LIMS.AddCounter = chkZähler.Checked
                Message.Append("LIMS.AddCounter = " & fParent._LIMS.AddCounter.ToString + vbCrLf)

                fParent._LIMS.EnableDTR = chkDTR.Checked
                Message.Append("LIMS.EnableDTR = " & fParent._LIMS.EnableDTR.ToString + vbCrLf)

                fParent._LIMS.AllowZeroFields = chkLeereFelder.Checked
                Message.Append("LIMS.AllowZeroFields = " & fParent._LIMS.AllowZeroFields.ToString + vbCrLf)

                fParent._LIMS.EnableRTS = chkRTS.Checked
                Message.Append("LIMS.EnableRTS = " & fParent._LIMS.EnableRTS.ToString + vbCrLf)

                fParent._LIMS.UseAlternativeNames = chkAltNames.Checked
                Message.Append("LIMS.UseAlternativeNames = " & fParent._LIMS.UseAlternativeNames.ToString + vbCrLf)

                fParent._LIMS.SendSingleDataRows = chkSingleData.Checked
                Message.Append("LIMS.SendDataComplete = " & fParent._LIMS.SendSingleDataRows.ToString + vbCrLf)

                fParent._LIMS.IncludeColumnName = chkIncludeHeader.Checked
                Message.Append("LIMS.IncludeColumnName = " & fParent._LIMS.IncludeColumnName.ToString + vbCrLf)

                fParent._LIMS.DatumIstEinFeld = chkDatumIstEinFeld.Checked
                Message.Append("LIMS.DatumIstEinFeld = " & fParent._LIMS.DatumIstEinFeld.ToString + vbCrLf)

                fParent._LIMS.ChangeSamplePlace = chkAltPlace.Checked
                Message.Append("LIMS.ChangeSamplePlace = " & fParent._LIMS.ChangeSamplePlace.ToString + vbCrLf)

                Message.Append("LIMS.TimerInterval = " & fParent._LIMS.TimerInterval.ToString(CI) + vbCrLf)

                fParent._LIMS.UseEstimetedMinValue = chkKleineSchätzwerte.Checked
                Message.Append("LIMS.UseEstimetedMinValue = " & fParent._LIMS.UseEstimetedMinValue.ToString + vbCrLf)

                fParent._LIMS.UseEstimetedMaxValue = chkGrosseSchätzwerte.Checked
                Message.Append("LIMS.UseEstimetedMaxValue = " & fParent._LIMS.UseEstimetedMaxValue.ToString + vbCrLf)

                fParent._LIMS.UseAcronValriablePlace = chkACRON_Place.Checked
                Message.Append("LIMS.UseAcronValriablePlace = " & fParent._LIMS.UseAcronValriablePlace.ToString + vbCrLf)

                fParent._LIMS.UseAcronValriableType = chkACRON_Type.Checked
                Message.Append("LIMS.UseAcronValriableType = " & fParent._LIMS.UseAcronValriableType.ToString + vbCrLf)

                fParent._LIMS.ProbenahmeDatum = chkProbenahmedatum.Checked
                Message.Append("LIMS.Probenahmedatum = " & fParent._LIMS.ProbenahmeDatum.ToString + vbCrLf)

                fParent._LIMS.ProbenahmeZeit = chkProbenahmeZeit.Checked
                Message.Append("LIMS.ProbenahmeZeit = " & fParent._LIMS.ProbenahmeZeit.ToString + vbCrLf)

                fParent._LIMS.Probenehmer = chkProbenehmer.Checked
                Message.Append("LIMS.Probenehmer = " & fParent._LIMS.Probenehmer.ToString + vbCrLf)

                fParent._LIMS.Probetyp = chkProbeTyp.Checked
                Message.Append("LIMS.ProbeTyp = " & fParent._LIMS.Probetyp.ToString + vbCrLf)

                ' dicEncoding maps the list position to the stored encoding number, and a negative
                ' number is stored as 0. SetSettings finds the list position again by searching
                ' the dictionary values in order, so the round trip holds only while each key
                ' equals the position of its value in that order.
                fParent._LIMS.Encoding = dicEncoding.Item(lstEncoding.SelectedIndex)
                If fParent._LIMS.Encoding < 0 Then fParent._LIMS.Encoding = 0
                Message.Append("LIMS.Encoding = " & fParent._LIMS.Encoding.ToString(CI) + vbCrLf)

                ' AcronFilePath is saved trimmed from the second path box in every mode, whereas
                ' FilePath takes the same box untrimmed and only in Acron mode.
                fParent._LIMS.AcronFilePath = txtDateiPfad2.Text.Trim
                Message.Append("LIMS.AcronFilePath = " & fParent._LIMS.AcronFilePath + vbCrLf)

                Message.Append("LIMS.MaximumWaitTime = " & fParent._LIMS.MaximumWaitTime.ToString(CI) + vbCrLf)

                Message.Append("LIMS.StandardFields : " + vbCrLf)
                ' One row per standard field: row x of dtLIMS1 writes index x of the four
                ' StandardField arrays, so each array needs at least as many slots as the table
                ' has rows; a shorter array throws, and the save then returns False.
                For x = 0 To dtLIMS1.Rows.Count - 1
                    DR = dtLIMS1.Rows(x)

                    'Settings in das Gerät übertragen:

                    fParent._LIMS.StandardFieldName(x) = DR("Feldname").ToString
                    fParent._LIMS.StandardFieldsSendTo(x) = CBool(DR("SendToLIS"))
                    fParent._LIMS.StandardFieldSize(x) = CInt(DR("Chars"))
                    fParent._LIMS.StandardFieldPosition(x) = CInt(DR("Pos"))

                    Message.Append("FieldName(" & x.ToString(CI) & ") = " & DR("Feldname").ToString + ", ")
                    Message.Append("Field(" & x.ToString(CI) & ") = " & CBool(DR("SendToLIS")).ToString + ", ")
                    Message.Append("FieldSize(" & x.ToString(CI) & ") = " & CInt(DR("Chars")).ToString(CI) + ", ")
                    Message.Append("FieldPosition(" & x.ToString(CI) & ") = " & CInt(DR("Pos")).ToString(CI) + vbCrLf)
                Next

                ' The list position is the count itself: position 0 means no extra fields,
                ' position 3 means three. Each array is then rebuilt with that many slots, and a
                ' count of 0 gives empty arrays.
                gridDataAnzahl = lstAnzahl.SelectedIndex

                fParent._LIMS.AdditionalFieldsCount = gridDataAnzahl
                ' ReDim without Preserve drops the old names, sizes and positions; they are
                ' refilled from dtLIMS2 below, so dtLIMS2 must hold at least this many rows or the
                ' loop throws.
                ReDim fParent._LIMS.AdditionalFieldName(gridDataAnzahl - 1)
                fParent._LIMS.AdditionalFieldName.Initialize()

                ReDim fParent._LIMS.AdditionalFieldSize(gridDataAnzahl - 1)
                fParent._LIMS.AdditionalFieldSize.Initialize()

                ReDim fParent._LIMS.AdditionalFieldPosition(gridDataAnzahl - 1)
                fParent._LIMS.AdditionalFieldPosition.Initialize()

                ' frmAddFenster fills one value per field; kept values stay.
                ReDim Preserve fParent._LIMS.AdditionalFieldValue(gridDataAnzahl - 1)
                If gridDataAnzahl > 0 Then
                    Message.Append("LIMS.AdditionalFields : " + vbCrLf)
                    For i = 0 To gridDataAnzahl - 1
                        ' Columns are read by index: 1 is the name, 2 the size and 3 the position,
                        ' while column 0 only holds the row number shown in the grid. A name cell
                        ' left empty by SetGridLims2 is DBNull and is saved as an empty string.
                        DR = dtLIMS2.Rows(i)
                        fParent._LIMS.AdditionalFieldName(i) = DR(1).ToString
                        fParent._LIMS.AdditionalFieldSize(i) = CInt(DR(2))
                        fParent._LIMS.AdditionalFieldPosition(i) = CInt(DR(3))

                        Message.Append("AdditionalFieldName(" & i.ToString(CI) & ") = " & DR(1).ToString + ", ")
                        Message.Append("AdditionalFieldSize(" & i.ToString(CI) & ") = " & CInt(DR(2)).ToString(CI) + ", ")
                        Message.Append("AdditionalFieldPosition(" & i.ToString(CI) & ") = " & CInt(DR(3)).ToString(CI) + vbCrLf)
                    Next
                End If

                ' Example: with 5 standard fields marked to send and 3 extra fields, FieldCount
                ' becomes 8. AnzahlFelder is counted by SetSettings and kept current by the grid
                ' handler, so this sum relies on SetSettings having run first.
                fParent._LIMS.FieldCount = AnzahlFelder + gridDataAnzahl
                Message.Append("LIMS.FieldCount = " & fParent._LIMS.FieldCount.ToString(CI) + vbCrLf)

                fParent._LIMS.Encoding = dicEncoding.Item(lstEncoding.SelectedIndex)
                If fParent._LIMS.Encoding <= 0 Then fParent._LIMS.Encoding = 0

                ' The alternative places table is written back, with its schema, only when it was
                ' flagged as changed and has been loaded.
                If TableHasChanged = True AndAlso dsPlaces IsNot Nothing Then
                    dsPlaces.WriteXml(MyParent.Alternative_Lims_Places_Path, XmlWriteMode.WriteSchema)
                End If

                MyParent._Log_Writer.WriteLog(Message.ToString, 3, 1030)
                MyParent._Writer.Save_Message = " --- User " & MyParent._MN_User.User_Name & " changed settings for LIMS data export"

                '* Basis-Klasse instanzieren
                If chkUseNothing.Checked = False Then

                    ' The writer is rebuilt only when an export mode is active; with export
                    ' switched off, this method leaves the parent's writer as it is.
                    MyParent.CreateLIMSWriter()


                End If

                Application.UseWaitCursor = False

                Return True
            Catch ex As Exception
                Me.WriteError("Sub SaveSettings", ex)

                Return False
            End Try

        Finally
            ' Clears the log buffer on both the success and the failure path.
            Message.Remove(0, Message.Length)
            Message = Nothing
        End Try


    End Function


    ''' <summary>
    ''' Fills the dialog from _LIMS; any exception is logged through WriteError, and the controls
    ''' set before it keep their values. SaveSettings and the grid handler rely on AnzahlFelder,
    ''' which is counted only here.
    ''' </summary>
    Private Sub SetSettings()
        Dim DR As DataRow = Nothing
        Try
            Dim anzahl2 As Integer
            Dim x As Integer
            Dim i As Integer
            Try

                Dim fParent As frmUVIS = MyParent

                ' Only the box that matches Type is checked and none is unchecked, so a Type
                ' outside these six values leaves the boxes as they were.
                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing Then
                    chkUseNothing.Checked = True
                End If
                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.file Then
                    chkUseFile.Checked = True
                End If

                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.COM Then
                    chkUseCOM.Checked = True
                End If

                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.TCP_IP Then
                    chkUseTCPIP.Checked = True
                End If

                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.database Then
                    chkUseDataBase.Checked = True
                End If

                If fParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.Acron Then
                    chkUseAcron.Checked = True
                End If


                txtDateiPfad2.Text = fParent._LIMS.AcronFilePath

                txtDateipfad.Text = fParent._LIMS.FilePath
                Me.txtMaximumWaitTime.Text = fParent._LIMS.MaximumWaitTime.ToString(CI)
                ' Milliseconds are shown as seconds with a fraction, for example 2500 becomes 2.5,
                ' and SaveSettings multiplies back by 1000.
                txtTimerInterval.Text = (fParent._LIMS.TimerInterval / 1000.0).ToString(CI)

                ' These positions come straight from the stored settings; a value outside a list's
                ' range throws and stops the rest of the loading.
                lstStartzeichen.SelectedIndex = fParent._LIMS.StartChar
                lstTrennzeichen.SelectedIndex = fParent._LIMS.SepChar
                lstEndezeichen.SelectedIndex = fParent._LIMS.EndChar
                lstZeilenende.SelectedIndex = fParent._LIMS.LineEnd


                If fParent._LIMS.CheckSumPos = 0 Then
                    rbtVorEnde.Checked = True
                End If
                If fParent._LIMS.CheckSumPos = 1 Then
                    rbtNachEnde.Checked = True
                End If


                ' Any separator other than a point, including an empty one, selects the comma
                ' entry.
                If fParent._LIMS.Dezimaltrennzeichen = "." Then
                    lstDezimaltrenner.SelectedIndex = 0
                Else
                    lstDezimaltrenner.SelectedIndex = 1
                End If


                txtServer.Text = fParent._LIMS.Server
                txtDateiname.Text = fParent._LIMS.FileName


                Me.txtTCP_Port.Text = fParent._LIMS.TCP_Port.ToString(CI).Trim
                lstCOMPort.SelectedIndex = fParent._LIMS.COMPort
                lstBaudrate.SelectedIndex = fParent._LIMS.Baud
                lstDatenbits.SelectedIndex = fParent._LIMS.DBits
                lstStopbits.SelectedIndex = fParent._LIMS.SBits
                lstParitaet.SelectedIndex = fParent._LIMS.Parity
                lstHandshake.SelectedIndex = fParent._LIMS.HandShake

                ' The position limit in the grid handler and the numbering of extra fields both
                ' start from this value: the standard fields that are sent (FieldCount also counts
                ' the extra fields).
                AnzahlFelder = Array.FindAll(fParent._LIMS.StandardFieldsSendTo, Function(Senden) Senden).Length

                ' The checksum position buttons can be used only when a checksum is configured.
                If MyParent._LIMS.CheckSum = True Then
                    rbtVorEnde.Enabled = True
                    rbtNachEnde.Enabled = True
                Else
                    rbtVorEnde.Enabled = False
                    rbtNachEnde.Enabled = False
                End If

                chkZähler.Checked = fParent._LIMS.AddCounter
                chkLeereFelder.Checked = fParent._LIMS.AllowZeroFields
                chkDTR.Checked = fParent._LIMS.EnableDTR
                chkAltNames.Checked = fParent._LIMS.UseAlternativeNames

                chkSingleData.Checked = fParent._LIMS.SendSingleDataRows
                chkIncludeHeader.Checked = fParent._LIMS.IncludeColumnName
                chkKleineSchätzwerte.Checked = fParent._LIMS.UseEstimetedMinValue
                chkGrosseSchätzwerte.Checked = fParent._LIMS.UseEstimetedMaxValue
                ' The second pair of estimate checkboxes mirrors the first pair at load time;
                ' SaveSettings reads only the first pair.
                chkKleineSchätzwerte2.Checked = chkKleineSchätzwerte.Checked
                chkGrosseSchätzwerte2.Checked = chkGrosseSchätzwerte.Checked
                chkACRON_Place.Checked = fParent._LIMS.UseAcronValriablePlace
                chkACRON_Type.Checked = fParent._LIMS.UseAcronValriableType
                chkDatumIstEinFeld.Checked = fParent._LIMS.DatumIstEinFeld
                chkAltPlace.Checked = fParent._LIMS.ChangeSamplePlace
                chkProbenahmedatum.Checked = fParent._LIMS.ProbenahmeDatum
                chkProbenahmeZeit.Checked = fParent._LIMS.ProbenahmeZeit
                chkProbenehmer.Checked = fParent._LIMS.Probenehmer
                chkProbeTyp.Checked = fParent._LIMS.Probetyp


                ' The alternative places and names buttons are enabled only while their checkbox
                ' is on.
                If chkAltPlace.Checked = True Then
                    cmdAltPlaces.Enabled = True
                Else
                    cmdAltPlaces.Enabled = False
                End If

                If chkAltNames.Checked = True Then
                    cmdAltNames.Enabled = True
                Else
                    cmdAltNames.Enabled = False
                End If

                ' Searches dicEncoding's values in their enumeration order for the stored encoding
                ' and selects that position, or position 0 when it is not found. Example: if the
                ' stored value is the third value, position 2 is selected, and SaveSettings later
                ' reads dicEncoding.Item(2).
                anzahl2 = 0
                Dim enc As Integer() = New Integer(dicEncoding.Values.Count - 1) {}
                dicEncoding.Values.CopyTo(enc, 0)
                For x = 0 To enc.GetUpperBound(0)
                    If fParent._LIMS.Encoding = enc(x) Then
                        anzahl2 = x
                        Exit For
                    End If
                Next

                lstEncoding.SelectedIndex = anzahl2


                ' Loads as many entries as the smaller of the row count and the array length, so
                ' neither is indexed past its end: with 12 rows and 10-slot arrays x runs 0 to 9,
                ' and with 8 rows it runs 0 to 7, leaving the last two array entries unshown.
                anzahl2 = dtLIMS1.Rows.Count - 1

                If dtLIMS1.Rows.Count >= fParent._LIMS.StandardFieldName.Length Then
                    anzahl2 = fParent._LIMS.StandardFieldName.GetUpperBound(0)
                End If

                For x = 0 To anzahl2

                    DR = dtLIMS1.Rows(x)

                    DR("Feldname") = fParent._LIMS.StandardFieldName(x)
                    DR("SendToLIS") = fParent._LIMS.StandardFieldsSendTo(x)
                    DR("Chars") = fParent._LIMS.StandardFieldSize(x)
                    DR("Pos") = fParent._LIMS.StandardFieldPosition(x)

                    ' IDs are renumbered from 1 in row order; ActualizeDataGrids sorts by this
                    ' column when it numbers the sent fields.
                    DR("ID") = x + 1
                Next


                ' AcceptChanges marks the loaded values as unchanged before the grid is rebound
                ' and redrawn.
                dtLIMS1.AcceptChanges()
                Me.GridLIMS1.DataSource = dtLIMS1
                Me.GridLIMS1.EndEdit()
                Me.GridLIMS1.Invalidate()
                Me.GridLIMS1.Refresh()


                ' The list position equals the extra-field count, as in SaveSettings. The table is
                ' rebuilt only for a count above zero; with zero, dtLIMS2 keeps whatever rows it
                ' already has.
                lstAnzahl.SelectedIndex = fParent._LIMS.AdditionalFieldsCount
                If fParent._LIMS.AdditionalFieldsCount > 0 Then
                    dtLIMS2.Rows.Clear()
                    For i = 0 To fParent._LIMS.AdditionalFieldsCount - 1

                        DR = dtLIMS2.NewRow

                        ' Column 0 holds the 1-based row number as text; columns 1 to 3 take name,
                        ' size and position in the layout SaveSettings reads back.
                        DR(0) = (i + 1).ToString(CI)
                        DR(1) = fParent._LIMS.AdditionalFieldName(i)
                        DR(2) = fParent._LIMS.AdditionalFieldSize(i)
                        DR(3) = fParent._LIMS.AdditionalFieldPosition(i)
                        dtLIMS2.Rows.Add(DR)

                    Next

                    dtLIMS2.AcceptChanges()
                    Me.GridLIMS2.EndEdit()
                    Me.GridLIMS2.Invalidate()
                    Me.GridLIMS2.Refresh()
                End If

            Catch ex As Exception
                Me.WriteError("Sub SetSettings", ex)

            End Try

        Finally
            DR = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Empties the extra-field table and rebinds the grid to it.
    ''' </summary>
    Private Sub ClearGridLims2()
        Try
            dtLIMS2.Rows.Clear()
            GridLIMS2.DataSource = dtLIMS2
            GridLIMS2.Refresh()
        Catch ex As Exception
            Me.WriteError("Sub ClearDataGrid2", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds Rows empty extra-field rows with size 0, positioned right after the sent standard
    ''' fields: with AnzahlFelder 5 and Rows 3 the positions are 6, 7 and 8. The name column stays
    ''' empty, and zero or a negative Rows leaves the table empty.
    ''' </summary>
    Private Sub SetGridLims2(Rows As Integer)
        Dim DR As DataRow = Nothing

        Try
            dtLIMS2.Rows.Clear()


            For i As Integer = 0 To Rows - 1

                DR = dtLIMS2.NewRow

                DR(0) = (i + 1).ToString(CI)
                DR(2) = 0
                DR(3) = AnzahlFelder + i + 1
                dtLIMS2.Rows.Add(DR)

            Next

            GridLIMS2.Refresh()
        Catch ex As Exception
            Me.WriteError("Sub SetDataGrid2", ex)
        Finally
            DR = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes positions after an edit: the extra fields are renumbered to follow the sent
    ''' standard fields, then the standard-field table is ranked and renumbered through a DataView.
    ''' </summary>
    Private Sub ActualizeDataGrids()
        Dim DR As DataRow = Nothing

        Try
            Dim i As Integer

            ' Extra field i gets AnzahlFelder + i + 1, so after a send flag is turned off and 4
            ' sent fields remain, two extra fields move to 5 and 6.
            If dtLIMS2.Rows.Count > 0 Then
                For i = 0 To dtLIMS2.Rows.Count - 1
                    DR = dtLIMS2.Rows(i)
                    DR(3) = AnzahlFelder + i + 1
                Next
            End If

            Using dv As New DataView(dtLIMS1)

                ' Walking the view in Pos order, column 4 of each row gets its 0-based rank, so
                ' the row with the smallest Pos gets 0.
                dv.Sort = "Pos"

                Dim j As Integer
                For j = 0 To dv.Count - 1

                    DR = dv(j).Row
                    DR(4) = j
                Next
                ' The view is then walked in ID order: each row whose send flag in column 1 is
                ' true gets the next number from 1 in column 3, and every other row gets 0.
                ' Example: flags true, false, true give 1, 0, 2.
                dv.Sort = "ID"


                Dim k As Integer = 1
                For j = 0 To dv.Count - 1
                    DR = dv(j).Row
                    If CBool(DR(1)) Then
                        DR(3) = k
                        k += 1
                    Else
                        DR(3) = 0
                    End If

                Next
            End Using

        Catch ex As Exception
            Me.WriteError("Sub ActualizeDataGrids", ex)
        Finally
            DR = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Checks one edited GridLIMS1 cell by column and then calls ActualizeDataGrids. Values written
    ''' back into the cell from inside the handler raise CellValueChanged again, so each correction
    ''' passes through this handler a second time with the corrected value.
    ''' </summary>
    Private Sub GridLIMS1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles GridLIMS1.CellValueChanged
        Try

            Dim n1 As Integer = -99
            Dim n1Old As Integer = -99

            ' Header cells, and every change made while IsSystem is True, skip all checks and the
            ' renumbering.
            If e.ColumnIndex < 0 Or e.RowIndex < 0 Or Me.IsSystem = True Then
                Exit Sub
            End If

            ' An empty name only beeps and selects the cell; the empty value stays in the grid,
            ' and this exit also skips the renumbering.
            If e.ColumnIndex = 0 Then
                Dim s1 As String = Me.GridLIMS1.Rows(e.RowIndex).Cells(0).Value.ToString.Trim
                If s1 = String.Empty Then
                    System.Media.SystemSounds.Exclamation.Play()
                    Me.GridLIMS1.Rows(e.RowIndex).Cells(0).Selected = True
                    Exit Sub
                End If
            End If


            ' Turning the send flag off or on moves AnzahlFelder by one, keeping it equal to the
            ' number of sent standard fields counted by SetSettings.
            If e.ColumnIndex = 1 Then
                If CBool(Me.GridLIMS1.Rows(e.RowIndex).Cells(1).Value) = False Then
                    AnzahlFelder = AnzahlFelder - 1
                Else
                    AnzahlFelder = AnzahlFelder + 1
                End If
            End If

            ' Field size is clamped to 0 to 255; text that cannot convert to an integer is
            ' replaced by 0.
            If e.ColumnIndex = 2 Then
                Try
                    n1 = CInt(Me.GridLIMS1.Rows(e.RowIndex).Cells(2).Value)
                    If n1 < 0 Then
                        GridLIMS1.Rows(e.RowIndex).Cells(2).Value = 0
                    End If
                    If n1 > 255 Then
                        GridLIMS1.Rows(e.RowIndex).Cells(2).Value = 255
                    End If

                Catch ex As Exception
                    GridLIMS1.Rows(e.RowIndex).Cells(2).Value = 0
                End Try
            End If

            ' The old position comes from dtBackup through GetOldValue. A position above the sent
            ' standard fields plus the extra-field count is undone: with 5 sent fields and 2
            ' extras, 8 reverts to the old value, while 7 is passed to SetNewValue together with
            ' the old value.
            If e.ColumnIndex = 3 Then
                Try
                    n1Old = GetOldValue(e.RowIndex, e.ColumnIndex, dtBackup)
                    n1 = CInt(Me.GridLIMS1.Rows(e.RowIndex).Cells(3).Value)
                    If n1 < 0 Then
                        GridLIMS1.Rows(e.RowIndex).Cells(3).Value = 0
                    End If

                    If n1 > AnzahlFelder + lstAnzahl.SelectedIndex Then
                        GridLIMS1.Rows(e.RowIndex).Cells(3).Value = n1Old
                    Else
                        SetNewValue(e.RowIndex, e.ColumnIndex, n1Old, n1)
                    End If
                Catch ex As Exception
                    ' A value that fails to convert, or any error from the helpers, sets the
                    ' position to 0.
                    GridLIMS1.Rows(e.RowIndex).Cells(3).Value = 0
                End Try
            End If

            GridLIMS1.Invalidate()

            ' Runs after every accepted change, so the rank column and the sent-field numbering in
            ' column 3 are recomputed even when only a size changed.
            ActualizeDataGrids()

        Catch ex As Exception
            WriteError("Sub DataGrid_CellValueChanged, e.ColumnIndex = " & e.ColumnIndex.ToString(CI) & ", e.RowIndex = " & e.RowIndex.ToString(CI), ex)
        End Try

    End Sub

End Class
