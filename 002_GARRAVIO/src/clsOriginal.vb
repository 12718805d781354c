' Turns measurement text into a protected original data file, and reads such files back.
' SetOriginalString cleans the text and calls SaveFile, which writes each line plus user, device
' and hash attributes into a netCDF file. That file is then read back as windows-1252 text,
' encrypted through the parent form's encryptor, rewritten and marked read-only. SetFilePath runs
' the reverse through OpenFile: it decrypts into a .tmp file, reads the attributes and lines,
' checks the data and user hashes, and fills the header and text builders exposed by the
' properties. SetMyParent must be assigned first, since every step goes through the frmUVIS
' instance. OriginalType must be set before SetOriginalString, and Is_Error reports the outcome of
' the last save or open.
Option Strict On
Option Explicit On
Imports System, System.Text, System.Globalization, System.IO
Imports System.Windows.Forms

Friend Class clsOriginal
    Implements IDisposable
    Private disposed As Boolean = False
    ''' <summary>
    ''' Owning form that supplies paths, language strings, the writer, encryptor, hashing and device
    ''' data; the save and open paths use it without checking for Nothing.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Text received through SetOriginalString; SaveFile replaces it with the rebuilt line set that
    ''' is hashed and stored.
    ''' </summary>
    Private Inhalt As String = String.Empty
    ''' <summary>
    ''' Line text read back from an opened file after the hash check; OpenFile copies it into
    ''' CDFText and GetOriginalString returns it.
    ''' </summary>
    Private OInhalt As String = String.Empty
    ''' <summary>
    ''' Character count of the saved file's full path as text, for example "40" for a 40-character
    ''' path; stored as original_file_length.
    ''' </summary>
    Private PfadLänge As String = String.Empty
    Private CreationDate As String = String.Empty
    Private CreationTime As String = String.Empty
    Private SerialNumber As String = String.Empty
    Private UserName As String = String.Empty
    Private UserDomainName As String = String.Empty
    Private UserRole As String = String.Empty
    Private ComputerName As String = String.Empty
    Private PhotometerUser As String = String.Empty
    Private FileLength As Int32 = 0
    Private DataOrigin As String = String.Empty
    Private FilePath As String = String.Empty
    Private netCDFVersion As String = String.Empty
    Private SoftwareVersion As String = String.Empty
    Private PhotometerSoftwareVersion As String = String.Empty
    Private OFile As String = String.Empty
    ''' <summary>
    ''' SaveFile and OpenFile set this False at their start and True when they fail or reject a
    ''' file; exposed as Is_Error.
    ''' </summary>
    Private Fehler As Boolean = False
    ''' <summary>
    ''' CDFText holds the line data of the last opened file and CDFKopf a "key : value" header
    ''' describing it; OpenFile rebuilds both and Dispose sets both to Nothing.
    ''' </summary>
    Private CDFText As StringBuilder = Nothing
    Private CDFKopf As StringBuilder = Nothing
    Private HashC As String = String.Empty
    Private HashU As String = String.Empty
    ''' <summary>
    ''' Picks the file name prefix in SaveFile; a value outside 0 to 11 matches no Case and leaves
    ''' the prefix empty.
    ''' </summary>
    Private OType As Int32 = 0
#Region "Properties"
    Friend ReadOnly Property Hash_code As String
        Get
            Return HashC
        End Get
    End Property
    Friend ReadOnly Property User_Hash_code As String
        Get
            Return HashU
        End Get
    End Property
    Friend ReadOnly Property Get_CDF_Text As String
        Get
            Return CDFText.ToString
        End Get
    End Property
    Friend ReadOnly Property Get_CDF_Header As String
        Get
            Return CDFKopf.ToString
        End Get
    End Property
    Friend ReadOnly Property Is_Error As Boolean
        Get
            Return Fehler
        End Get
    End Property
    Friend ReadOnly Property Creation_Date As String
        Get
            Return CreationDate
        End Get
    End Property
    Friend ReadOnly Property Creation_Time As String
        Get
            Return CreationTime
        End Get
    End Property
    Friend ReadOnly Property Serial_Number As String
        Get
            Return SerialNumber
        End Get
    End Property
    Friend ReadOnly Property Photometer_User As String
        Get
            Return PhotometerUser
        End Get
    End Property
    Friend ReadOnly Property Software_Version As String
        Get
            Return SoftwareVersion
        End Get
    End Property
    Friend ReadOnly Property netCDF_Version As String
        Get
            Return netCDFVersion
        End Get
    End Property
    Friend ReadOnly Property User_Name As String
        Get
            Return UserName
        End Get
    End Property
    Friend ReadOnly Property User_Role As String
        Get
            Return UserRole
        End Get
    End Property
    Friend ReadOnly Property User_Domain_Name As String
        Get
            Return UserDomainName
        End Get
    End Property
    Friend ReadOnly Property Computer_Name As String
        Get
            Return ComputerName
        End Get
    End Property
    Friend ReadOnly Property File_Length As Int32
        Get
            Return FileLength
        End Get
    End Property
    Friend ReadOnly Property File_Path As String
        Get
            Return FilePath
        End Get
    End Property
    Friend ReadOnly Property Data_Origin As String
        Get
            Return DataOrigin
        End Get
    End Property
    ''' <summary>
    ''' property get  -- returns original data if original file was opened
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property GetOriginalString As String
        Get
            Try
                OInhalt = OInhalt.Trim
                ' Trim strips any trailing CRLF, so one CRLF is appended to any text of two or
                ' more characters; shorter text makes Substring throw, which is logged, and the
                ' value is returned as it stands.
                If OInhalt.Substring(OInhalt.Length - 2, 2) <> vbCrLf Then
                    OInhalt += vbCrLf
                End If
            Catch ex As Exception
                WriteError("Property GetOriginalString", ex)
            End Try
            Return (OInhalt)
        End Get
    End Property
    ''' <summary>
    ''' property set -- set data from experiment; create antihash; create new original file
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend WriteOnly Property SetOriginalString As String
        Set(ByVal value As String)
            Try
                Inhalt = value
                ' Values of 20 characters or fewer are ignored: nothing is saved and Fehler keeps
                ' its previous value.
                If Inhalt.Length > 20 Then
                    Dim i As Int32
                    ' Drops leading characters with codes 0 to 30 one at a time, so a leading CR
                    ' LF (13, 10) goes before the first printable character; a value made only of
                    ' such characters ends in an exception, which is logged.
                    Do
                        i = Asc(Inhalt.Substring(0, 1))
                        If i <= 30 Then
                            Inhalt = Inhalt.Substring(1)
                        End If
                    Loop Until i > 30
                    Inhalt = Inhalt.Trim
                    If Inhalt.Substring(Inhalt.Length - 2, 2) <> vbCrLf Then
                        Inhalt += vbCrLf
                    End If
                    ' SaveFile reads OType for the name prefix, so OriginalType must already be
                    ' set.
                    SaveFile()
                End If
            Catch ex As Exception
                WriteError("Property SetOriginalString", ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' property Set ---supplements the constant values defined in frmUVIS
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend WriteOnly Property OriginalType As Int32
        Set(ByVal value As Int32)
            OType = value
        End Set
    End Property
    ''' <summary>
    ''' property SET, -- set original file path; open file
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend WriteOnly Property SetFilePath As String
        Set(ByVal value As String)
            Try
                ' An existing path is opened and decrypted at once; a missing one only shows the
                ' localized NoFile message, with Fehler and the stored values left unchanged.
                OFile = value
                If File.Exists(OFile) Then
                    OpenFile()
                Else
                    Dim sTmp As String = MyParent._lang.GetLangVal("clsOriginal", "NoFile")
                    MessageBox.Show(sTmp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                WriteError("Property SetFilePath, value = " & value, ex)
            End Try
        End Set
    End Property
#End Region
#Region "IDisposable Support"
    Friend ReadOnly Property IsDisposed As Boolean
        Get
            Return disposed
        End Get
    End Property
    ''' <summary>
    ''' Empties and drops both builders, so Get_CDF_Text and Get_CDF_Header must not be read
    ''' afterwards; disposed is set True even when disposing is False.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not disposed Then
                If disposing Then
                    Inhalt = String.Empty
                    If CDFText.Length > 0 Then
                        CDFText.Remove(0, CDFText.Length)
                    End If
                    If CDFKopf.Length > 0 Then
                        CDFKopf.Remove(0, CDFKopf.Length)
                    End If
                    CDFKopf = Nothing
                    CDFText = Nothing
                    disposed = True
                    'frees managed resources 
                End If
            End If
            disposed = True
        Catch ex As Exception
            WriteError("Overloads Sub Dispose, disposing =" & disposing.ToString, ex)
        End Try
    End Sub
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Forwards the error to the parent's error writer with the class and caller prefixed; any
    ''' failure here, including a parent not yet set, is swallowed so error reporting never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrString As String = "Class clsOriginal, " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(ErrString, e)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Both builders are created up front, so the header and text properties work before any file
    ''' is opened and return empty text.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        Try
            CDFText = New StringBuilder(10000)
            CDFKopf = New StringBuilder(5000)
            disposed = False
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
    Friend Property SetMyParent As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    ''' <summary>
    ''' Sub Save File
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveFile()
        ' Writes Inhalt as a new encrypted, read-only netCDF file under the parent's original save
        ' path; on any exception the error is logged, the busy flag cleared and Fehler set.
        Fehler = False
        Dim FName2 As String
        Dim Pfad2 As String = String.Empty
        FName2 = String.Empty
        Try
            ' The parent stays marked busy for the whole save; both the success path and the catch
            ' clear the flag.
            MyParent._Software.IsBusy = True
            Dim sNamePräfix As String = String.Empty
            Dim sPfad As String = MyParent.Original_Save_Path               'Pfad des Anwender
            ' Creates the target folder on first use, so the free-name search below runs against
            ' an existing directory.
            If Directory.Exists(sPfad) = False Then                 'existiert nicht, ..das im anwender liegt?
                Directory.CreateDirectory(sPfad)
            End If
            Select Case OType
                Case 0
                    sNamePräfix = "offline_"
                Case 1
                    sNamePräfix = "online_"
                Case 2
                    sNamePräfix = "standard_"
                Case 3
                    sNamePräfix = "bio_"
                Case 4
                    sNamePräfix = "multi_"
                Case 5
                    sNamePräfix = "colour_"
                Case 6
                    sNamePräfix = "kinetic_"
                Case 7
                    sNamePräfix = "encymatic_test_"
                Case 8
                    sNamePräfix = "brewery_test_"
                Case 9
                    sNamePräfix = "device_test_"
                Case 10
                    sNamePräfix = "autosampler_"
                Case 11
                    sNamePräfix = "method_"
            End Select
            ' The GUID is requested with the bare prefix, before the date and time are appended to
            ' it.
            Dim GuidFo As String = MyParent.WriteGUID(sNamePräfix, "original_file")
            sNamePräfix &= Format(DateTime.Now, "yyyy_MM_dd")
            ' "hh" is the 12-hour clock, so a save at 14:05 gets "_02_05_"; saves at 02:05 and
            ' 14:05 on the same day share the name stem and differ only in the letter suffix.
            sNamePräfix = sNamePräfix & "_" & Format(DateTime.Now, "hh_mm") & "_"
            ' Tries suffixes A to Z (codes 65 to 90), then doubled letters from code 91 on: 91
            ' gives AA and 92 gives BB. The search continues until a path does not exist yet.
            Dim i As Int32 = 65
            Do                                          'Filename
                If i < 91 Then
                    FName2 = sNamePräfix & (Chr(i)) & ".cdf"
                Else
                    FName2 = sNamePräfix & (Chr(i - 26)) & (Chr(i - 26)) & ".cdf"
                End If
                Pfad2 = sPfad & "\" & FName2
                i += 1
            Loop Until Not File.Exists(Pfad2) = True
            PfadLänge = (Pfad2.Length).ToString(CI)
            Dim dataOriginText As String = "QUARIRIA "

            ' data_origin combines the status label text with a serial: the last serial number
            ' when the device serial contains "-", otherwise the device serial itself.
            dataOriginText &= MyParent.ToolStripStatusLabel13.Text & " S/N = "
            If MyParent._Geraet.Seriennummer.IndexOf("-", StringComparison.Ordinal) > -1 Then
                If MyParent._Geraet.LetzteSeriennummer <> String.Empty Then
                    dataOriginText &= MyParent._Geraet.LetzteSeriennummer
                Else
                    dataOriginText &= "no SN detected"
                End If
            Else
                dataOriginText &= MyParent._Geraet.Seriennummer
            End If
            Using MyCDF As New clsNetCDF
                MyCDF.SetMyParent = MyParent
                Dim netCDFDllVersion As String = MyCDF.DLL_Version
                ' The netCDF library takes the path as it is; under Mono "\" is no separator.
                MyCDF.CDF_Create(Pfad2.Replace("\"c, Path.DirectorySeparatorChar), 0)
                ' Normalized the same way as in SetOriginalString, so the text ends in one CRLF
                ' before it is split.
                Inhalt = Inhalt.Trim
                If Inhalt.Substring(Inhalt.Length - 2, 2) <> vbCrLf Then
                    Inhalt += vbCrLf
                End If
                Dim AHashData As String = String.Empty
                Dim NewData As StringBuilder
                ' Splitting on CR leaves each following element starting with LF. Every element
                ' loses its CR/LF, is trimmed and drops one trailing tab, so "a;b" CRLF "c;d" CRLF
                ' becomes "a;b", "c;d" and "".
                Dim Zeilen() As String = Inhalt.Split(ControlChars.Cr)
                For i = 0 To Zeilen.GetUpperBound(0)
                    Zeilen(i) = Zeilen(i).Replace(ControlChars.Lf, String.Empty)
                    Zeilen(i) = Zeilen(i).Replace(ControlChars.Cr, String.Empty)
                    Zeilen(i) = Zeilen(i).Trim()
                    If Zeilen(i).Length > 0 Then
                        If Zeilen(i).Substring(Zeilen(i).Length - 1, 1) = ControlChars.Tab Then
                            Zeilen(i) = Zeilen(i).Substring(0, Zeilen(i).Length - 1)
                        End If
                    End If
                Next
                ' All elements but the last are rejoined with CRLF, and the last only if it is not
                ' blank. Because the text ends in CRLF the last element is empty and dropped, so
                ' the hashed text ends in a single CRLF, the form OpenFile rebuilds.
                NewData = New StringBuilder(1000)
                For i = 0 To Zeilen.GetUpperBound(0) - 1
                    NewData.Append(Zeilen(i) & vbCrLf)
                Next
                If Not Zeilen(Zeilen.GetUpperBound(0)).Trim = String.Empty Then
                    NewData.Append(Zeilen(Zeilen.GetUpperBound(0)) & vbCrLf)
                End If
                Inhalt = NewData.ToString
                ' The hash covers the rebuilt text and is stored as data_hash_code; OpenFile
                ' recomputes it over the lines it reads back.
                AHashData = MyParent.CreateHash(Inhalt)
                Dim dims(1) As Int32        'Dimensionen definieren
                ' _line_count is the element count including the trailing empty element, so it is
                ' 3 for two data lines; _field_count counts only the ";"-separated fields of the
                ' first line.
                MyCDF.CDF_DefDim("_line_count", Zeilen.Length)
                dims(0) = MyCDF.DIM_ID
                Dim felder() As String = Zeilen(0).Split(";"c)
                MyCDF.CDF_DefDim("_field_count", felder.Length)
                dims(1) = MyCDF.DIM_ID
                MyCDF.VAR_ID = -1       ' VAR_ID ohne Bedeutung bei GLOBAL Attribute
                ' Every attribute below is global (VAR_ID -1), and OpenFile reads them back by
                ' these exact names.
                MyCDF.CDF_PutTextATT(dataOriginText, "data_origin")
                MyCDF.CDF_PutTextATT(Pfad2, "original_file_path")
                MyCDF.CDF_PutTextATT(PfadLänge, "original_file_length")
                MyCDF.CDF_PutTextATT("Example Labs GmbH & Co. KG", "copy_right")
                MyCDF.CDF_PutTextATT(MyParent._MN_User.Computer_Name, "computer_name")
                MyCDF.CDF_PutTextATT(MyParent._MN_User.Domain_Name, "user_domain_name")
                MyCDF.CDF_PutTextATT(MyParent._MN_User.User_Name, "user_name")
                MyCDF.CDF_PutTextATT(MyParent._MN_User.Role, "user_role")
                MyCDF.CDF_PutTextATT(netCDFDllVersion, "netcdf_version")
                MyCDF.CDF_PutTextATT(Application.ProductVersion, "evaluation_software_version")
                MyCDF.CDF_PutTextATT(MyParent._Geraet.PhotometerVersion, "photometer_software_version")
                MyCDF.CDF_PutTextATT(Photometer_User, "photometer_user")
                MyCDF.CDF_PutTextATT(MyParent._MN_User.User_Name, "_user")
                ' The serial_number attribute switches to the last serial only when the device
                ' serial contains "-2", a narrower test than the "-" used for data_origin.
                If MyParent._Geraet.Seriennummer.IndexOf("-2", StringComparison.Ordinal) > -1 Then
                    MyCDF.CDF_PutTextATT(MyParent._Geraet.LetzteSeriennummer, "serial_number")
                Else
                    MyCDF.CDF_PutTextATT(MyParent._Geraet.Seriennummer, "serial_number")
                End If
                ' GetCreationDate returns the date at index 0 and culture information at index 1;
                ' the time comes from the VB runtime's current TimeString.
                Dim creationDateInfo() As String = MyParent.GetCreationDate(False, False)
                MyCDF.CDF_PutTextATT(creationDateInfo(1), "culture_info")
                MyCDF.CDF_PutTextATT(creationDateInfo(0), "creation_date")
                MyCDF.CDF_PutTextATT(TimeString, "creation_time")
                MyCDF.CDF_PutTextATT(AHashData, "data_hash_code")
                MyCDF.CDF_PutTextATT(GuidFo, "file_guid")
                MyCDF.CDF_PutTextATT(MyParent._MN_User.HashCode, "user_hash_code")
                Dim Feldname As String
                ' Only non-empty lines get a "_line_<index>" attribute, and each keeps its
                ' position from the split, so the trailing empty element never gets one.
                For i = 0 To Zeilen.GetUpperBound(0)
                    If Zeilen(i).Length > 0 Then
                        Zeilen(i) = Zeilen(i).Replace(ControlChars.Lf, String.Empty)
                        Feldname = "_line_" & i.ToString(CI)
                        MyCDF.CDF_PutTextATT(Zeilen(i), Feldname)
                    End If
                Next
                ' Definitions must be ended and the file closed before its bytes are read back
                ' below for encryption.
                MyCDF.CDF_EndDef()
                MyCDF.CDF_Close()
            End Using
            ' The netCDF file is read as windows-1252 text so the encryptor can work on a string;
            ' OpenFile reads and writes with the same encoding when it decrypts.
            Dim SInhalt As String = MyParent._Writer.ReadText(Pfad2, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            MyParent._Encryptor.Set_Data = SInhalt
            MyParent._Encryptor.Encrypt()
            SInhalt = MyParent._Encryptor.Get_Data
            ' The plain file is deleted and the encrypted text written to the same path. It is
            ' then marked read-only, so OpenFile must lift that attribute to read it.
            If File.Exists(Pfad2) Then
                File.Delete(Pfad2)
            End If
            MyParent._Writer.SaveText(SInhalt, Pfad2, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
            File.SetAttributes(Pfad2, FileAttributes.ReadOnly)
            MyParent._Software.IsBusy = False
        Catch ex As Exception
            WriteError("Sub SaveFile, Pfad2 = " & Pfad2 & ", FName2 = " & FName2, ex)
            MyParent._Software.IsBusy = False
            Fehler = True
        End Try
    End Sub
   
    ''' <summary>
    ''' Sub Clear Existing Values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearValues()
        Try
            DataOrigin = String.Empty
            FilePath = String.Empty
            FileLength = 0
            ComputerName = String.Empty
            UserDomainName = String.Empty
            UserName = String.Empty
            UserRole = String.Empty
            netCDFVersion = String.Empty
            SoftwareVersion = String.Empty
            PhotometerUser = String.Empty
            SerialNumber = String.Empty
            CreationDate = String.Empty
            CreationTime = String.Empty
            HashC = String.Empty
            HashU = String.Empty
        Catch ex As Exception
            WriteError("Sub ClearValues", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sub open File
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OpenFile()
        ' Decrypts OFile into a .tmp copy, reads it with the netCDF class, verifies the hashes and
        ' fills the fields, OInhalt, CDFKopf and CDFText; any exception clears the values, shows
        ' OpenErr and sets Fehler.
        Fehler = False
        Dim sTmp As String = String.Empty
        ' The decrypted copy sits next to the original and is removed again on the success,
        ' wrong-file, quarantine and exception paths.
        Dim Pfad2 As String = OFile & ".tmp"
        Dim SOrg As String
        Dim RowFe As Int32
        Dim ColFe As Int32
        Try
            If CDFText.Length > 0 Then
                CDFText.Remove(0, CDFText.Length)
            End If
            MyParent._Software.IsBusy = True
            ' The file's attributes are saved, set to Normal for the read and restored right
            ' after, so a read-only original stays read-only.
            Dim OAttr As FileAttributes = File.GetAttributes(OFile)
            File.SetAttributes(OFile, FileAttributes.Normal)
            SOrg = MyParent._Writer.ReadText(OFile, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252")) 'display.text
            File.SetAttributes(OFile, OAttr)
            MyParent._Encryptor.Set_Data = SOrg
            ' Decryption reverses the encryption SaveFile applied; the result is written out
            ' because the netCDF class opens files by path.
            MyParent._Encryptor.Decrypt()
            SOrg = MyParent._Encryptor.Get_Data
            If File.Exists(Pfad2) Then
                File.Delete(Pfad2)
            End If
            MyParent._Writer.SaveText(SOrg, Pfad2, FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252")) 'display.text als display.cdf abgespeichert
            RowFe = 0
            ColFe = 0
            Dim original_file_guid As String = String.Empty
            Using MyCDF As New clsNetCDF
                MyCDF.SetMyParent = MyParent
                MyCDF.CDF_Open(Pfad2.Replace("\"c, Path.DirectorySeparatorChar), 0)                    ' CDF file open
                Dim dims(1) As Int32
                dims(0) = CInt(MyCDF.CDF_GetDimID("_line_count"))
                ' A negative ID for _line_count means the file lacks SaveFile's layout. The user
                ' is told, the temp file removed and Fehler set, and the previously stored values
                ' are kept.
                If dims(0) < 0 Then
                    sTmp = MyParent._lang.GetLangVal("clsOriginal", "WrongFile")
                    MessageBox.Show(sTmp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent._Writer.Save_Message = " --- tried to open file " & OFile & ", this is not an original file!"
                    Try
                        MyCDF.CDF_Close()
                        If File.Exists(Pfad2) Then
                            File.Delete(Pfad2)
                        End If
                    Catch
                    End Try
                    Fehler = True                   ' Error flag
                    MyParent._Software.IsBusy = False
                    Exit Sub
                End If
                dims(1) = CInt(MyCDF.CDF_GetDimID("_field_count"))
                ' RowFe and ColFe are the dimension lengths minus one, the highest line and field
                ' index; with _line_count 3, RowFe is 2.
                RowFe = CInt(MyCDF.CDF_GetDimLen(dims(0))) - 1          'line count
                ColFe = CInt(MyCDF.CDF_GetDimLen(dims(1))) - 1          'column count
                DataOrigin = MyCDF.CDF_GetAttText(-1, "data_origin").Trim
                FilePath = MyCDF.CDF_GetAttText(-1, "original_file_path").Trim
                ' original_file_length was stored as digits of the path length; CInt turns it back
                ' into a number and throws on other text, which ends in the outer catch.
                FileLength = CInt(MyCDF.CDF_GetAttText(-1, "original_file_length").Trim)
                ComputerName = MyCDF.CDF_GetAttText(-1, "computer_name").Trim
                UserDomainName = MyCDF.CDF_GetAttText(-1, "user_domain_name").Trim
                UserName = MyCDF.CDF_GetAttText(-1, "user_name").Trim
                UserRole = MyCDF.CDF_GetAttText(-1, "user_role").Trim
                netCDFVersion = MyCDF.CDF_GetAttText(-1, "netcdf_version").Trim
                SoftwareVersion = MyCDF.CDF_GetAttText(-1, "evaluation_software_version").Trim
                PhotometerSoftwareVersion = MyCDF.CDF_GetAttText(-1, "photometer_software_version").Trim
                ' An empty photometer software version is shown as "----".
                If PhotometerSoftwareVersion = String.Empty Then
                    PhotometerSoftwareVersion = "----"
                End If
                PhotometerUser = MyCDF.CDF_GetAttText(-1, "photometer_user").Trim
                SerialNumber = MyCDF.CDF_GetAttText(-1, "serial_number").Trim
                CreationDate = MyCDF.CDF_GetAttText(-1, "creation_date").Trim
                CreationTime = MyCDF.CDF_GetAttText(-1, "creation_time").Trim
                HashC = MyCDF.CDF_GetAttText(-1, "data_hash_code").Trim
                HashU = MyCDF.CDF_GetAttText(-1, "user_hash_code").Trim
                ' Any failure reading file_guid is swallowed and leaves the guid empty, which is
                ' then passed on to the printer.
                Try
                    original_file_guid = MyCDF.CDF_GetAttText(-1, "file_guid").Trim
                Catch ex As Exception
                End Try
                OInhalt = String.Empty
                Dim Zeile As String = String.Empty
                Dim ihh As Int32
                ' Lines are read for indices 0 to RowFe, each followed by CRLF. If reading an
                ' attribute fails, the catch ends the loop and keeps the lines gathered so far.
                Try
                    For ihh = 0 To RowFe
                        Zeile = MyCDF.CDF_GetAttText(-1, "_line_" & ihh.ToString(CI))
                        OInhalt = OInhalt & Zeile & vbCrLf
                    Next
                Catch
                End Try
                ' Rebuilt into the same trimmed, single-CRLF form that SaveFile hashed.
                OInhalt = OInhalt.Trim
                If OInhalt.Substring(OInhalt.Length - 2, 2) <> vbCrLf Then
                    OInhalt += vbCrLf
                End If
                ' The hash is checked against data_hash_code. On a mismatch it is retried without
                ' the last 9 characters, and if that matches the shortened text is kept.
                Dim HashData As String = MyParent.CreateHash(OInhalt)
                If HashData <> HashC Then
                    HashData = MyParent.CreateHash(OInhalt.Substring(0, (OInhalt.Length - 9)))
                    If HashData <> HashC Then
                        MyParent._Writer.Save_Message = "   --- original data file " & OFile & " is corrupted"
                        sTmp = MyParent._lang.GetLangVal("clsOriginal", "CorruptData") & vbCrLf
                        ' With the IsSave setting, a file failing both checks is copied to the
                        ' quarantine folder, the original and temp files are deleted, the values
                        ' are cleared and Fehler is set. File.Copy throws if that name already
                        ' exists in quarantine, which leads to the outer catch.
                        If MyParent._Software.IsSave Then
                            sTmp &= MyParent._lang.GetLangVal("clsOriginal", "IsSave")
                            MessageBox.Show(sTmp, MyParent._lang.GetLangVal("General", "Messagebox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Dim QPath As String = MyParent.Quanrantine_Path
                            ' The file name is taken after the last backslash of OFile and reused
                            ' for the quarantine copy.
                            Dim iTrenn As Int32 = OFile.LastIndexOf("\", StringComparison.Ordinal)
                            Dim FName As String = OFile.Substring(iTrenn + 1)
                            File.Copy(OFile, (QPath & "\" & FName))
                            MyParent._Writer.Save_Message = "   --- software security is set to 'high', move file " & OFile & " to quarantine folder " & QPath & "\" & FName
                            Try
                                File.SetAttributes(OFile, FileAttributes.Normal)
                                File.Delete(OFile)
                                MyParent._Writer.Save_Message = "   --- " & OFile & " deleted"
                                If File.Exists(Pfad2) Then
                                    File.Delete(Pfad2)
                                    MyParent._Writer.Save_Message = "   --- " & Pfad2 & " deleted"
                                End If
                            Catch ex As Exception
                            End Try
                            OInhalt = String.Empty
                            ClearValues()
                            MyParent._Software.IsBusy = False
                            Fehler = True
                            Exit Sub
                        Else
                            ' Without IsSave the user is warned and loading continues with the
                            ' unverified text.
                            sTmp &= MyParent._lang.GetLangVal("frmuvis", "TryCorruptFile")
                            MessageBox.Show(sTmp, MyParent._lang.GetLangVal("General", "Messagebox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            MyParent._Writer.Save_Message = "   --- try to load corrupt file"
                        End If
                    Else
                        OInhalt = OInhalt.Substring(0, OInhalt.Length - 9)
                    End If
                    ' Logged whenever the first hash failed and the file was not quarantined,
                    ' including when the shortened text matched.
                    MyParent._Writer.Save_Message = "   --- try to load corrupt file"
                End If
                ' Compares the hash of the stored user name with user_hash_code; a mismatch only
                ' shows a warning and loading continues.
                Dim HashUser As String = MyParent.CreateHash(UserName)
                If HashUser <> HashU Then
                    MyParent._Writer.Save_Message = "   --- original data file " & OFile & " : user name " & UserName & " is corrupted/changed"
                    sTmp = MyParent._lang.GetLangVal("clsOriginal", "CorruptUser")
                    MessageBox.Show(sTmp, MyParent._lang.GetLangVal("General", "Messagebox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                MyCDF.CDF_Close()                   'CDF file close
            End Using
            ' The header is rebuilt from scratch on each open, and its title depends on the
            ' parent's current connection type, not on data read from the file.
            If CDFKopf.Length > 0 Then
                CDFKopf.Remove(0, CDFKopf.Length)
            End If
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Or MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                CDFKopf.Append("QUARIRIA® UV/VIS Data Export (original data file)" & vbCrLf)
            Else
                CDFKopf.Append("QUARIRIA® VIS Data Export (original data file)" & vbCrLf)
            End If

            ' The header shows RowFe and ColFe, the highest indices, one less than the stored
            ' dimension lengths.
            CDFKopf.Append("_line_count : " & RowFe.ToString(CI) & vbCrLf)
            CDFKopf.Append("_field_count : " & ColFe.ToString(CI) & vbCrLf)
            CDFKopf.Append("data_origin : " & DataOrigin & vbCrLf)
            CDFKopf.Append("original_file_path : " & FilePath & vbCrLf)
            CDFKopf.Append("original_file_length : " & FileLength.ToString(CI) & vbCrLf)
            CDFKopf.Append("computer_name : " & ComputerName & vbCrLf)
            CDFKopf.Append("user_domain_name : " & UserDomainName & vbCrLf)
            CDFKopf.Append("user_name : " & UserName & vbCrLf)
            CDFKopf.Append("user_role : " & UserRole & vbCrLf)
            CDFKopf.Append("netcdf_version : " & netCDFVersion & vbCrLf)
            CDFKopf.Append("evaluation_software_version : " & SoftwareVersion & vbCrLf)
            CDFKopf.Append("photometer_user : " & PhotometerUser & vbCrLf)

            CDFKopf.Append("serial_number : " & SerialNumber & vbCrLf)
            CDFKopf.Append("creation_date : " & CreationDate & vbCrLf)
            CDFKopf.Append("creation_time : " & CreationTime & vbCrLf)
            CDFKopf.Append("data_hash_code : " & HashC & vbCrLf)
            CDFKopf.Append("user_hash_code : " & HashU & vbCrLf)

            CDFKopf.Append(vbCrLf)
            CDFKopf.Append("photometer data : " & vbCrLf)
            ' CDFText was emptied at the start of OpenFile, so it now holds only this file's
            ' lines.
            CDFText.Append(OInhalt)         'CDF_Text is string value of original file (netCDF format)
            If File.Exists(Pfad2) Then
                File.Delete(Pfad2)
            End If
            ' Passes the file's GUID, or an empty string if it could not be read, to the printer.
            MyParent._Printer.FileGuid = original_file_guid
            MyParent._Software.IsBusy = False
        Catch ex As Exception
            ' Any exception logs the error, removes the temp file, shows the localized OpenErr
            ' message, clears the busy flag, sets Fehler and empties every value read so far.
            WriteError("Sub OpenFile", ex)
            Try
                If File.Exists(Pfad2) Then
                    File.Delete(Pfad2)
                End If
            Catch
            End Try
            sTmp = MyParent._lang.GetLangVal("clsOriginal", "OpenErr")
            MessageBox.Show(sTmp, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            MyParent._Software.IsBusy = False
            Fehler = True
            ClearValues()
            OInhalt = String.Empty
        End Try
    End Sub
End Class
