' Startup helpers of the main form that read the encrypted LIMS file, check printers, replace
' internet addresses from an ini file, and check, run and report program updates. ReadLIMSSettings
' decrypts _LIMS.xml, reads it into a DataSet, encrypts it again, and passes each column through
' the LimsWert overloads into _LIMS. The current _LIMS values serve as defaults, so a missing
' table or column changes nothing. GetInternetPath fills the _HTTP addresses, and MakeUpdate
' downloads from _HTTP.HttpPfadUpdate. Every method except the LimsWert overloads catches its own
' errors and logs them with WriteError instead of throwing.
Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** LIMS-Einstellungen lesen *** "

    ''' <summary>
    ''' Reads the LIMS settings that SaveLIMSSettings writes (Data_Path\ini\_LIMS.xml, encrypted
    ''' like the ini file): LIMS_SETTINGS (one row), SEND_STANDARD_FIELD (one row per standard
    ''' field) and ADD_FIELD_NAMES (only with additional fields). Without the file, or for a
    ''' column the file lacks, the values of Initialize_LIMS stay.
    ''' </summary>
    Private Sub ReadLIMSSettings()
        ' The path is built from Data_Path and is fixed, so it does not follow IniPfad or any
        ' folder the settings set.
        Dim Path As String = Data_Path & "\ini\_LIMS.xml"
        Dim Row As DataRow = Nothing

        Try
            If Not IO.File.Exists(Path) Then
                ' With no file the method ends before any decrypting or logging through _Writer,
                ' and every _LIMS value stays as it was.
                _Log_Writer.WriteLog(" --- LIMS file " & Path & " not found, LIMS standard settings used", 4, 1065)
                Exit Sub
            End If

            ' Decrypt, read and encrypt again, as ReadSettings does with the ini file.
            EncryptIni(Path, False)

            Using DS As New System.Data.DataSet
                DS.Locale = CI
                _Writer.DS_Read_XML(Path, DS, System.Text.Encoding.GetEncoding("windows-1252"))
                ' The file on disk is encrypted again as soon as the DataSet holds its contents,
                ' before any value is applied, so an error while applying values cannot leave it
                ' decrypted.
                EncryptIni(Path, True)

                'Table Lims Settings
                If DS.Tables.Contains("LIMS_SETTINGS") AndAlso DS.Tables("LIMS_SETTINGS").Rows.Count > 0 Then
                    ' Only the first row counts; any further rows of LIMS_SETTINGS are ignored.
                    Row = DS.Tables("LIMS_SETTINGS").Rows(0)

                    ' Each call passes the current value as its default, so a column the file
                    ' lacks or leaves empty keeps the value from Initialize_LIMS.
                    Me._LIMS.Type = LimsWert(Row, "Type", Me._LIMS.Type)
                    Me._LIMS.StartChar = LimsWert(Row, "StartChar", Me._LIMS.StartChar)
                    Me._LIMS.SepChar = LimsWert(Row, "SepChar", Me._LIMS.SepChar)
                    Me._LIMS.EndChar = LimsWert(Row, "EndChar", Me._LIMS.EndChar)
                    Me._LIMS.LineEnd = LimsWert(Row, "LineEnd", Me._LIMS.LineEnd)
                    Me._LIMS.CheckSum = LimsWert(Row, "CheckSum", Me._LIMS.CheckSum)
                    Me._LIMS.CheckSumPos = LimsWert(Row, "CheckSumPos", Me._LIMS.CheckSumPos)
                    Me._LIMS.Server = LimsWert(Row, "Server", Me._LIMS.Server)
                    Me._LIMS.AcronFilePath = LimsWert(Row, "AcronFilePath", Me._LIMS.AcronFilePath)
                    Me._LIMS.FilePath = LimsWert(Row, "FilePath", Me._LIMS.FilePath)
                    Me._LIMS.FileName = LimsWert(Row, "FileName", Me._LIMS.FileName)
                    Me._LIMS.COMPort = LimsWert(Row, "COMPort", Me._LIMS.COMPort)
                    Me._LIMS.Baud = LimsWert(Row, "Baud", Me._LIMS.Baud)
                    Me._LIMS.DBits = LimsWert(Row, "DBits", Me._LIMS.DBits)
                    Me._LIMS.SBits = LimsWert(Row, "SBits", Me._LIMS.SBits)
                    Me._LIMS.Parity = LimsWert(Row, "Parity", Me._LIMS.Parity)
                    Me._LIMS.HandShake = LimsWert(Row, "Handshake", Me._LIMS.HandShake)
                    ' The columns DTR, TRS and HTTP_Port hold EnableDTR, EnableRTS and TCP_Port.
                    Me._LIMS.EnableDTR = LimsWert(Row, "DTR", Me._LIMS.EnableDTR)
                    Me._LIMS.EnableRTS = LimsWert(Row, "TRS", Me._LIMS.EnableRTS)
                    ' This count can still be lowered further down, once the rows of
                    ' ADD_FIELD_NAMES are known.
                    Me._LIMS.AdditionalFieldsCount = LimsWert(Row, "AdditionalFields", Me._LIMS.AdditionalFieldsCount)
                    Me._LIMS.TCP_Port = LimsWert(Row, "HTTP_Port", Me._LIMS.TCP_Port)
                    Me._LIMS.AddCounter = LimsWert(Row, "AddCounter", Me._LIMS.AddCounter)
                    Me._LIMS.FieldCount = LimsWert(Row, "FieldCount", Me._LIMS.FieldCount)
                    Me._LIMS.AllowZeroFields = LimsWert(Row, "AllowZeroFields", Me._LIMS.AllowZeroFields)
                    Me._LIMS.UseAlternativeNames = LimsWert(Row, "UseAlternativeNames", Me._LIMS.UseAlternativeNames)
                    Me._LIMS.IncludeColumnName = LimsWert(Row, "IncludeColumnName", Me._LIMS.IncludeColumnName)
                    Me._LIMS.SendSingleDataRows = LimsWert(Row, "SendSingleDataRows", Me._LIMS.SendSingleDataRows)
                    Me._LIMS.Dezimaltrennzeichen = LimsWert(Row, "Dezimaltrennzeichen", Me._LIMS.Dezimaltrennzeichen)
                    Me._LIMS.TimerInterval = LimsWert(Row, "TimerInterval", Me._LIMS.TimerInterval)
                    Me._LIMS.UseEstimetedMaxValue = LimsWert(Row, "UseEstimetedMaxValue", Me._LIMS.UseEstimetedMaxValue)
                    Me._LIMS.UseEstimetedMinValue = LimsWert(Row, "UseEstimetedMinValue", Me._LIMS.UseEstimetedMinValue)
                    Me._LIMS.UseAcronValriablePlace = LimsWert(Row, "UseAcronValriablePlace", Me._LIMS.UseAcronValriablePlace)
                    Me._LIMS.UseAcronValriableType = LimsWert(Row, "UseAcronValriableType", Me._LIMS.UseAcronValriableType)
                    Me._LIMS.MaximumWaitTime = LimsWert(Row, "MaximumWaitTime", Me._LIMS.MaximumWaitTime)
                    Me._LIMS.DatumIstEinFeld = LimsWert(Row, "DatumIstEinFeld", Me._LIMS.DatumIstEinFeld)
                    Me._LIMS.ProbenahmeDatum = LimsWert(Row, "Probenahmedatum", Me._LIMS.ProbenahmeDatum)
                    Me._LIMS.ProbenahmeZeit = LimsWert(Row, "ProbenahmeZeit", Me._LIMS.ProbenahmeZeit)
                    Me._LIMS.Probenehmer = LimsWert(Row, "Probenehmer", Me._LIMS.Probenehmer)
                    Me._LIMS.Probetyp = LimsWert(Row, "ProbeTyp", Me._LIMS.Probetyp)
                    Me._LIMS.IsRemovableDisk = LimsWert(Row, "IsRemovableDisk", Me._LIMS.IsRemovableDisk)
                    Me._LIMS.ChangeSamplePlace = LimsWert(Row, "ChangeSamplePlace", Me._LIMS.ChangeSamplePlace)
                    Me._LIMS.Encoding = LimsWert(Row, "Encoding", Me._LIMS.Encoding)
                End If

                'Send Standard Fields
                ' Rows beyond the fields of this version are left out; fields the file does not
                ' have keep their start values.
                If DS.Tables.Contains("SEND_STANDARD_FIELD") AndAlso Me._LIMS.StandardFieldsSendTo IsNot Nothing Then
                    With DS.Tables("SEND_STANDARD_FIELD")
                        ' The loop runs to the smaller of the last row and the last array index.
                        ' With 12 rows and an upper bound of 9 it reads rows 0 to 9. With no rows
                        ' the end is -1 and nothing is read.
                        For i As Integer = 0 To Math.Min(.Rows.Count - 1, Me._LIMS.StandardFieldsSendTo.GetUpperBound(0))
                            Row = .Rows(i)
                            ' The fields are matched by row position, not by name, so row i of the
                            ' file always goes to field i.
                            Me._LIMS.StandardFieldsSendTo(i) = LimsWert(Row, "StandardField", Me._LIMS.StandardFieldsSendTo(i))
                            Me._LIMS.StandardFieldSize(i) = LimsWert(Row, "StandardFieldSize", Me._LIMS.StandardFieldSize(i))
                            Me._LIMS.StandardFieldPosition(i) = LimsWert(Row, "StandardFieldPosition", Me._LIMS.StandardFieldPosition(i))
                            Me._LIMS.StandardFieldName(i) = LimsWert(Row, "StandardFieldName", Me._LIMS.StandardFieldName(i))
                        Next
                    End With
                End If

                'Add Field Names
                Dim Zusatzfelder As Integer = 0
                If DS.Tables.Contains("ADD_FIELD_NAMES") Then Zusatzfelder = DS.Tables("ADD_FIELD_NAMES").Rows.Count
                If Zusatzfelder > 0 Then
                    ' ReDim without Preserve drops the old arrays. With 3 rows the four arrays
                    ' become indexes 0 to 2, and a missing column gives "", 0, 1 or "-". With no
                    ' rows the arrays are left untouched.
                    ReDim Me._LIMS.AdditionalFieldName(Zusatzfelder - 1)
                    ReDim Me._LIMS.AdditionalFieldSize(Zusatzfelder - 1)
                    ReDim Me._LIMS.AdditionalFieldPosition(Zusatzfelder - 1)
                    ReDim Me._LIMS.AdditionalFieldValue(Zusatzfelder - 1)
                    With DS.Tables("ADD_FIELD_NAMES")
                        For i As Integer = 0 To Zusatzfelder - 1
                            Row = .Rows(i)
                            Me._LIMS.AdditionalFieldName(i) = LimsWert(Row, "FieldName", String.Empty)
                            Me._LIMS.AdditionalFieldSize(i) = LimsWert(Row, "AdditionalFieldSize", 0)
                            Me._LIMS.AdditionalFieldPosition(i) = LimsWert(Row, "AdditionalFieldPosition", 1)
                            Me._LIMS.AdditionalFieldValue(i) = LimsWert(Row, "AdditionalFieldValue", "-")
                        Next
                    End With
                End If
                ' SaveLIMSSettings writes one row per additional field, so the count cannot be
                ' higher than the rows read.
                If Me._LIMS.AdditionalFieldsCount > Zusatzfelder Then Me._LIMS.AdditionalFieldsCount = Zusatzfelder
            End Using

            ' This is logged only when no error occurred; an exception skips straight to the
            ' Catch.
            _Writer.Save_Message = "   --- LIMS settings loaded, LIMS type = " & Me._LIMS.Type.ToString(CI)
        Catch ex As Exception
            WriteError("Sub ReadLIMSSettings", ex)
        Finally
            Row = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Value of a column of the LIMS file; the given value when the column is missing or empty.
    ''' </summary>
    Private Shared Function LimsWert(ByVal Row As DataRow, ByVal Spalte As String, ByVal Vorgabe As Integer) As Integer
        ' Contains is checked before the row is indexed, because indexing a missing column throws.
        ' DBNull is what an element present in the table but absent from this row gives.
        If Not Row.Table.Columns.Contains(Spalte) OrElse Row(Spalte) Is DBNull.Value Then Return Vorgabe
        ' CType converts whatever the column holds. Text it cannot read as a number throws, which
        ' ends ReadLIMSSettings in its Catch with the later values not applied.
        Return CType(Row(Spalte), Integer)
    End Function

    Private Shared Function LimsWert(ByVal Row As DataRow, ByVal Spalte As String, ByVal Vorgabe As Boolean) As Boolean
        If Not Row.Table.Columns.Contains(Spalte) OrElse Row(Spalte) Is DBNull.Value Then Return Vorgabe
        ' A value that is not a valid Boolean text throws here, with the same effect as in the
        ' Integer overload.
        Return CType(Row(Spalte), Boolean)
    End Function

    Private Shared Function LimsWert(ByVal Row As DataRow, ByVal Spalte As String, ByVal Vorgabe As String) As String
        If Not Row.Table.Columns.Contains(Spalte) OrElse Row(Spalte) Is DBNull.Value Then Return Vorgabe
        ' A string default is needed only for missing or empty columns, since any other value can
        ' be turned into text.
        Return Row(Spalte).ToString
    End Function

#End Region

#Region " *** Drucker, Internet *** "

    ''' <summary>
    ''' _Software.HatDrucker: True when a printer is installed.
    ''' </summary>
    Private Sub CheckPrinter()
        Try
            ' A failure while listing printers is treated as having no printer.
            _Software.HatDrucker = (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0)
            If _Software.HatDrucker Then
                _Writer.Save_Message = " --- printers installed : " & System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count.ToString(CI)
            Else
                _Writer.Save_Message = " --- no printer installed"
            End If
        Catch ex As Exception
            _Software.HatDrucker = False
            WriteError("Sub CheckPrinter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the internet addresses from InternetPfad (internet.ini), when the file is there.
    ''' Each line "Name = Adresse" with the name of an address of _HTTP (HttpPfadUpdate,
    ''' HttpPfadNanoCheck, HttpPfadUVVersion, HttpPfadImportantInformation) replaces it; empty
    ''' lines and lines starting with ";", "#" or "[" are skipped.
    ''' </summary>
    Private Sub GetInternetPath()
        Try
            ' A missing path, or a path naming a folder rather than a file, leaves the built-in
            ' _HTTP addresses unchanged.
            If InternetPfad Is Nothing OrElse Not IO.File.Exists(InternetPfad) Then Exit Sub

            Dim Inhalt As String = _Writer.ReadText(InternetPfad, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            ' Splitting on both CR and LF with RemoveEmptyEntries keeps CRLF line ends from
            ' producing blank lines.
            For Each Zeile As String In Inhalt.Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                Zeile = Zeile.Trim
                If Zeile = String.Empty OrElse Zeile.StartsWith(";", StringComparison.Ordinal) OrElse
                   Zeile.StartsWith("#", StringComparison.Ordinal) OrElse Zeile.StartsWith("[", StringComparison.Ordinal) Then Continue For

                Dim Trenner As Integer = Zeile.IndexOf("=", StringComparison.Ordinal)
                ' A value of -1 means there is no "=", and 0 means the name is empty; both lines
                ' are skipped. For "HttpPfadUpdate = x" the "=" is at 15, giving the name
                ' "HttpPfadUpdate" and the address "x".
                If Trenner < 1 Then Continue For
                Dim Name As String = Zeile.Substring(0, Trenner).Trim
                Dim Adresse As String = Zeile.Substring(Trenner + 1).Trim
                If Adresse = String.Empty Then Continue For

                ' Names are lower-cased before matching, so the case used in the file does not
                ' matter. A name that appears twice takes the address of its later line.
                Select Case LCase(Name)
                    Case "httppfadupdate" : _HTTP.HttpPfadUpdate = Adresse
                    Case "httppfadnanocheck" : _HTTP.HttpPfadNanoCheck = Adresse
                    Case "httppfaduvversion" : _HTTP.HttpPfadUVVersion = Adresse
                    Case "httppfadimportantinformation" : _HTTP.HttpPfadImportantInformation = Adresse
                    ' An unknown name skips the log line below, so only addresses that were
                    ' actually applied are logged.
                    Case Else : Continue For
                End Select
                _Writer.Save_Message = " --- internet address " & Name & " = " & Adresse & " (" & InternetPfad & ")"
            Next
        Catch ex As Exception
            WriteError("Sub GetInternetPath, InternetPfad = " & InternetPfad, ex)
        End Try
    End Sub

#End Region

#Region " *** Update *** "

    ''' <summary>
    ''' Checks that the web updater, which an update starts to replace the program file, is
    ''' beside the program. Without it the update menu is switched off. A program file
    ''' "GARRAVIO.exe.update" still there means that the last update was not finished.
    ''' </summary>
    Private Sub Test_Web_Updater()
        Try
            Dim Updater As String = Application.StartupPath & "\uvvis_webupdater.exe"
            ' Only the presence of the file is checked; it is not started or tested here.
            If IO.File.Exists(Updater) Then
                _Writer.Save_Update_Message = "   --- web updater found : " & Updater
            Else
                _Writer.Save_Update_Message = "   --- web updater " & Updater & " not found, update switched off"
                ' The menu is only disabled, never enabled, so a menu that is off by other means
                ' stays off.
                mnInfoUpdate.Enabled = False
            End If

            Dim Neu As String = Application.StartupPath & "\GARRAVIO.exe.update"
            ' This is only logged; the leftover file is neither removed nor used.
            If IO.File.Exists(Neu) Then
                _Writer.Save_Update_Message = "   --- " & Neu & " found, the last update was not finished"
            End If
        Catch ex As Exception
            WriteError("Sub Test_Web_Updater", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the update (_HTTP.HttpPfadUpdate) and installs it with clsUpdate. The second update
    ''' (IsSecondUpdate, after makesecondupdate.txt) copies the files again without restarting.
    ''' </summary>
    Friend Sub MakeUpdate(ByVal IsSecondUpdate As Boolean)
        Try
            ' The user sees a message when there is no connection, and nothing is logged to the
            ' update log.
            If Not Is_Internet_Connected Then
                MessageBox.Show(_lang.GetLangVal("frmUVIS", "NoInternet"), _lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            _Writer.Save_Update_Message = "   --- update started, second update = " & IsSecondUpdate.ToString & ", " & _HTTP.HttpPfadUpdate
            Using Aktualisierung As New clsUpdate
                Aktualisierung.SetMyParent = Me
                Aktualisierung.GetHTTPZip(_HTTP.HttpPfadUpdate, IsSecondUpdate)
                ' The protocol of clsUpdate is logged first, and the error note follows it only
                ' when Status is True.
                _Writer.Save_Update_Message = Aktualisierung.GetProtocoll
                If Aktualisierung.Status Then
                    _Writer.Save_Update_Message = "   --- update ended with error"
                End If
            End Using
        Catch ex As Exception
            WriteError("Sub MakeUpdate, IsSecondUpdate = " & IsSecondUpdate.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the information file of an update (InfoFile) in the display window; the window
    ''' deletes the file when it is closed.
    ''' </summary>
    Private Sub ShowInfoFile()
        Try
            ' The file is read before the window is created, so a read error reaches the Catch
            ' with no window opened.
            Dim Inhalt As String = _Writer.ReadText(InfoFile, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))

            ' Anzeigefenster is replaced by a new window each time; an older display window is not
            ' closed here.
            Anzeigefenster = New frmAnzeige
            Anzeigefenster.SetMyParent = Me
            Anzeigefenster.MdiParent = Me
            ' Manual start position is needed so that Location (0, 0) takes effect, placing the
            ' child at the top left of the MDI area.
            Anzeigefenster.StartPosition = FormStartPosition.Manual
            Anzeigefenster.Location = New Point(0, 0)
            Anzeigefenster.Get_Inhalt = Inhalt
            ' The window receives the path as well as the text, because it deletes this file when
            ' it is closed.
            Anzeigefenster.Info_Path = InfoFile
            Anzeigefenster.Show()
            CheckFormFonts(Anzeigefenster.Controls, Anzeigefenster.Text)
            Anzeigefenster.BringToFront()
        Catch ex As Exception
            WriteError("Sub ShowInfoFile, InfoFile = " & InfoFile, ex)
        End Try
    End Sub

#End Region

End Class
