Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Hash *** "

    ''' <summary>
    ''' Check sum of a text, stored in files and compared when they are read again: SHA-256 of
    ''' the UTF-8 bytes as 64 hex digits (upper case). The same text always gives the same hash.
    ''' </summary>
    Friend Function CreateHash(ByVal Text As String) As String
        Try
            If Text Is Nothing Then Text = String.Empty
            Using Sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                Dim Wert() As Byte = Sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Text))
                Return BitConverter.ToString(Wert).Replace("-", String.Empty)
            End Using
        Catch ex As Exception
            WriteError("Function CreateHash", ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Check sum of the points of a scan: every pair "x;y" (culture-independent, all digits) on
    ''' its own line, then hashed as text.
    ''' </summary>
    Friend Function CreateHash(ByVal X() As Double, ByVal Y() As Double) As String
        Try
            Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim Punkte As New System.Text.StringBuilder
            If X IsNot Nothing Then
                For i As Integer = 0 To X.GetUpperBound(0)
                    Punkte.Append(X(i).ToString("G17", Inv))
                    Punkte.Append(";"c)
                    If Y IsNot Nothing AndAlso i <= Y.GetUpperBound(0) Then Punkte.Append(Y(i).ToString("G17", Inv))
                    Punkte.Append(ChrW(10))
                Next
            End If
            Return CreateHash(Punkte.ToString)
        Catch ex As Exception
            WriteError("Function CreateHash(X, Y)", ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Check sum of the data arrays of a colour measurement: each array's values
    ''' (culture-independent, all digits) separated by ";", one array per line, then hashed as text.
    ''' </summary>
    Friend Function CreateHash(ByVal Werte()() As Double) As String
        Try
            Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim Zeilen As New System.Text.StringBuilder
            If Werte IsNot Nothing Then
                For Each Reihe As Double() In Werte
                    If Reihe IsNot Nothing Then Zeilen.Append(String.Join(";", Reihe.Select(Function(w) w.ToString("G17", Inv))))
                    Zeilen.Append(ChrW(10))
                Next
            End If
            Return CreateHash(Zeilen.ToString)
        Catch ex As Exception
            WriteError("Function CreateHash(Werte)", ex)
        End Try
        Return String.Empty
    End Function

#End Region

#Region " *** GUID-Datenbank *** "

    ''' <summary>
    ''' New document id. It is kept as Last_Guid and recorded in the GUID database (GUIDPfad)
    ''' with its kind (Art, e.g. "StandardMethodToClipboard"), the name, date, time and user.
    ''' </summary>
    Friend Function WriteGUID(ByVal Art As String, ByVal Name As String) As String
        Dim NeueGUID As String = String.Empty
        Try
            If _Encryptor IsNot Nothing Then NeueGUID = _Encryptor.New_GUID
            If NeueGUID = String.Empty Then NeueGUID = System.Guid.NewGuid.ToString
            LetzteGUID = NeueGUID

            If dtGUID Is Nothing Then OpenGUIDDB()
            If dtGUID IsNot Nothing Then
                Dim Zeile As DataRow = dtGUID.NewRow
                Zeile(0) = dtGUID.Rows.Count + 1
                Zeile(1) = Art
                Zeile(2) = Name
                Zeile(3) = Get_Date_String
                Zeile(4) = Get_Time_String
                Zeile(5) = _MN_User.User_Name
                Zeile(6) = NeueGUID
                dtGUID.Rows.Add(Zeile)
                _Writer.DS_Save_XML(GUIDPfad, dsGUID, System.Text.Encoding.GetEncoding("windows-1252"))
            End If
        Catch ex As Exception
            WriteError("Function WriteGUID, Art = " & Art & ", Name = " & Name, ex)
        End Try
        Return NeueGUID
    End Function

    ''' <summary>
    ''' Creates an empty GUID database at GUIDPfad: counter, kind, name, date, time, user, GUID
    ''' (the columns frmGUID shows).
    ''' </summary>
    Friend Sub MakeGUIDFile()
        Try
            Using ds As New DataSet("GUIDs")
                ds.Locale = CI
                Using dt As New DataTable("GUID")
                    dt.Locale = CI
                    dt.Columns.Add("Zaehler", GetType(System.Int32))
                    dt.Columns.Add("Probe", GetType(System.String))
                    dt.Columns.Add("Name", GetType(System.String))
                    dt.Columns.Add("Datum", GetType(System.String))
                    dt.Columns.Add("Zeit", GetType(System.String))
                    dt.Columns.Add("Anwender", GetType(System.String))
                    dt.Columns.Add("GUID", GetType(System.String))
                    ds.Tables.Add(dt)
                    _Writer.DS_Save_XML(GUIDPfad, ds, System.Text.Encoding.GetEncoding("windows-1252"))
                End Using
            End Using
            _Writer.Save_Message = " --- new guid database " & GUIDPfad & " created"
        Catch ex As Exception
            WriteError("Sub MakeGUIDFile, GUIDPfad = " & GUIDPfad, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the GUID database into dsGUID/dtGUID (dt_GUID); a missing file is created first.
    ''' </summary>
    Friend Sub OpenGUIDDB()
        Try
            If Not IO.File.Exists(GUIDPfad) Then MakeGUIDFile()
            If dsGUID IsNot Nothing Then dsGUID.Dispose()
            dsGUID = New DataSet
            dsGUID.Locale = CI
            _Writer.DS_Read_XML(GUIDPfad, dsGUID, System.Text.Encoding.GetEncoding("windows-1252"))
            If dsGUID.Tables.Count > 0 Then
                dtGUID = dsGUID.Tables(0)
            Else
                dtGUID = Nothing
            End If
        Catch ex As Exception
            WriteError("Sub OpenGUIDDB, GUIDPfad = " & GUIDPfad, ex)
        End Try
    End Sub

#End Region

#Region " *** Verschlüsselung, Rechte *** "

    ''' <summary>
    ''' Staff tool: encrypts (Modus 0) or decrypts (Modus 1) a chosen file in place, as the
    ''' program does with its ini files (EncryptIni).
    ''' </summary>
    Private Sub StaffEncrypt(ByVal Modus As Integer)
        Try
            If EncryptorOpenPath Is Nothing OrElse Not IO.Directory.Exists(EncryptorOpenPath) Then
                EncryptorOpenPath = Data_Path & "\ini"
            End If

            Dim Datei As String = String.Empty
            Using Auswahl As New OpenFileDialog
                Auswahl.InitialDirectory = EncryptorOpenPath
                Auswahl.CheckFileExists = True
                Auswahl.Multiselect = False
                If Modus = 0 Then
                    Auswahl.Title = mnEncrypt.Text
                Else
                    Auswahl.Title = mnDecrypt.Text
                End If
                If Auswahl.ShowDialog() <> DialogResult.OK Then Exit Sub
                Datei = Auswahl.FileName
            End Using

            EncryptorOpenPath = IO.Path.GetDirectoryName(Datei)

            If EncryptIni(Datei, Modus = 0) Then
                If Modus = 0 Then
                    _Writer.Save_Message = " --- file " & Datei & " encrypted"
                Else
                    _Writer.Save_Message = " --- file " & Datei & " decrypted"
                End If
                System.Media.SystemSounds.Asterisk.Play()
            Else
                System.Media.SystemSounds.Hand.Play()
            End If
        Catch ex As Exception
            WriteError("Sub StaffEncrypt, Modus = " & Modus.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' True when the user may write into the data folder. The access rules of the folder are
    ''' asked first; where they cannot be read, a test file is written and deleted.
    ''' </summary>
    Private Function HasWriteRight() As Boolean
        Try
            If clsMessageWriter.CanWriteToFolder(Data_Path) Then Return True
            Dim Testdatei As String = IO.Path.Combine(Data_Path, "write_test_" & System.Guid.NewGuid.ToString("N") & ".tmp")
            IO.File.WriteAllText(Testdatei, "test")
            IO.File.Delete(Testdatei)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the rights of the user: administrator (member of the administrators group),
    ''' authenticated (logged on by the system; everyone when authentication is switched off in
    ''' the settings) and the role written into the original files.
    ''' </summary>
    Private Sub CheckSecurity()
        Try
            Using Sicherheit As New clsWindowsSecurity
                Sicherheit.SetMyParent = Me
                _MN_User.Is_Administrator = Sicherheit.Is_User_In_Admin_Group
            End Using

            _MN_User.Is_Authenticated = False
            Try
                Using Identitaet As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                    _MN_User.Is_Authenticated = Identitaet.IsAuthenticated
                End Using
            Catch ex As Exception
                WriteError("Sub CheckSecurity(I)", ex)
            End Try
            If Not _Software.UseAuthentication Then _MN_User.Is_Authenticated = True

            If _MN_User.Is_Administrator Then
                _MN_User.Role = "Administrator"
            Else
                _MN_User.Role = "User"
            End If

            _Writer.Save_Message = " --- user " & _MN_User.User_Name & ", role = " & _MN_User.Role & ", authenticated = " & _MN_User.Is_Authenticated.ToString
        Catch ex As Exception
            WriteError("Sub CheckSecurity", ex)
        End Try
    End Sub

#End Region

End Class
