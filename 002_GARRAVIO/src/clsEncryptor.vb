Imports System.Media
Imports System.Runtime.InteropServices
Imports System.Text
Imports Excel = Microsoft.Office.Interop.Excel

Friend Class clsEncryptor
  Implements IDisposable
  Private MyParent As frmUVIS = Nothing
  Private K1 As String = String.Empty
  Private disposed As Boolean = False
  Private Eingang As String = String.Empty
  Private Ausgang As String = String.Empty
  Private Key As String = String.Empty
  Private IstBeschäftigt As Boolean = False
  Private K2 As String = String.Empty

  ''' <summary>
  ''' Set MyParent
  ''' </summary>
  ''' <value> the parental form</value>
  ''' <returns>the parental form</returns>
  Friend Property SetMyParent() As frmUVIS
    Get
      Return MyParent
    End Get
    Set(ByVal Value As frmUVIS)
      MyParent = Value
      Set_K2()
      GetStandardKey()
    End Set
  End Property

  Friend ReadOnly Property New_GUID() As String
    Get
      Return GetGUID()
    End Get
  End Property

  Friend WriteOnly Property Set_Key() As String
    Set(ByVal value As String)
      ' Set the encryption Key
      If (Not value = String.Empty) And Not (value = Key) Then
        Key = value
        MyParent._Writer.Save_Message = "   --- encryption key changed!"
      End If
    End Set
  End Property

  Friend ReadOnly Property Busy() As Boolean
    Get
      Return IstBeschäftigt
    End Get
  End Property

  Friend WriteOnly Property Set_Data() As String
    Set(ByVal Value As String)
      '---- Set Input ---
      Eingang = Value
    End Set
  End Property

  Friend ReadOnly Property Get_Data() As String
    Get
      Return Ausgang
    End Get
  End Property

  Friend ReadOnly Property IsDisposed() As Boolean
    Get
      Return disposed
    End Get
  End Property

#Region "Disposal"

  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    Try
      If Not disposed Then
        If disposing Then
          ' Free your own state.
          CleanUp()
        End If
      End If
      disposed = True
    Catch ex As Exception
      WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
    End Try
  End Sub

  Private Sub CleanUp()
    Try
      Eingang = String.Empty
      Ausgang = String.Empty
      Key = String.Empty
      IstBeschäftigt = False
      disposed = True
    Catch ex As Exception
    End Try
  End Sub

  Friend Overloads Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Try
      Dispose(True)
      GC.SuppressFinalize(Me)
    Catch ex As Exception
      WriteError("Overloads Sub Dispose", ex)
    End Try
  End Sub

#End Region

  ''' <summary>
  ''' Sub WriteError (alterntives Programm), write error to logfile and show messagebox
  ''' </summary>
  ''' <param name="Caller">name of the caller sub </param>
  ''' <param name="e">Exception e</param>
  ''' <remarks></remarks>
  Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
    Dim Text As String
    Try
      Text = "Class clsEncryptor, " & Caller
      If e Is Nothing Then
        Text = Text & ", continue running"
        MyParent.WriteErrorM(Text, Nothing)
        Exit Sub
      End If
      Text = Text & vbCrLf & e.ToString
      MyParent.WriteErrorM(Text, e)
    Catch
    End Try
  End Sub

  Friend Sub New()
    Try
      K1 = "<KEY_PART_1>"
      IstBeschäftigt = False
    Catch ex As Exception
      WriteError("Sub New", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Get the Standardkey
  ''' </summary>
  ''' <remarks>Key = K1 & "<KEY_PART_2>" & K2</remarks>
  Private Sub GetStandardKey()
    Key = K1 & "<KEY_PART_2>" & K2
  End Sub

  ''' <summary>
  ''' encrypt a string
  ''' </summary>
  ''' <remarks>IstBeschäftigt will be set to true and the Result of encrtying is available 
  ''' after IstBeschäftigt is set to falste </remarks>
  Friend Sub Encrypt()
    '--- encrypt to Ausgang ---

    IstBeschäftigt = True
    Dim Schlüssel() As Byte = Nothing
    Dim Text() As Byte = Nothing
    Dim i As Int32 = 0
    Dim j As Int32 = 0
    Dim Byt As Int32 = 0

    Try

      '--- set to standard, if empty ---
      If Key = String.Empty Then
        GetStandardKey()
        WriteError("Sub Encrypt, Key is empty, set to standard", Nothing)
      End If

      '--- leer ---
      If Eingang = String.Empty Then
        SystemSounds.Hand.Play()
        WriteError("Sub Encrypt, Input is empty", Nothing)
        IstBeschäftigt = False
        Exit Sub
      End If

      '--- Initialisierung ---
      Schlüssel = System.Text.Encoding.Unicode.GetBytes(Key)
      Text = System.Text.Encoding.Unicode.GetBytes(Eingang)
      Ausgang = String.Empty
      j = 0

      For i = 0 To Text.Length - 1
        If j > Schlüssel.Length - 1 Then j = 0
        Byt = CInt(Text(i)) + CInt(Schlüssel(j))
        If Byt > 255 Then Byt = Byt - 255
        Text(i) = CType(Byt, Byte)
        j += 1
      Next

      '--- Text wieder in Base64 konvertieren und senden ---
      Ausgang = System.Convert.ToBase64String(Text)
      IstBeschäftigt = False
    Catch ex As Exception
      WriteError("Sub Encrypt", ex)
      IstBeschäftigt = False
    Finally
      Schlüssel = Nothing
      Text = Nothing
      Schlüssel = Nothing
      Text = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' decrypt a string
  ''' </summary>
  ''' <remarks>IstBeschäftigt will be set to true and the Result of decrtying is available 
  ''' after IstBeschäftigt is set to falste </remarks>
  Friend Sub Decrypt()
    IstBeschäftigt = True
    Dim Schlüssel() As Byte = Nothing
    Dim Text() As Byte = Nothing
    Dim i As Int32 = 0
    Dim j As Int32 = 0
    Dim Byt As Int32 = 0

    Try
      Ausgang = String.Empty
      '--- set to standard, if empty ---
      If Key = String.Empty Then
        GetStandardKey()
        WriteError("Sub Decrypt, Key is empty, set to standard", Nothing)
      End If

      If Eingang = String.Empty Then
        SystemSounds.Hand.Play()
        WriteError("Sub Decrypt, Input is empty", Nothing)
        IstBeschäftigt = False
        Exit Sub
      End If

      CheckBytes()

      '--- Initialisierung ---
      Schlüssel = System.Text.Encoding.Unicode.GetBytes(Key)
      Text = System.Convert.FromBase64String(Eingang)

      j = 0
      For i = 0 To Text.Length - 1
        If j > Schlüssel.Length - 1 Then j = 0
        Byt = CInt(Text(i)) - CInt(Schlüssel(j))
        If Byt < 0 Then Byt = Byt + 255
        Text(i) = CType(Byt, Byte)
        j += 1
      Next

      '--- Text wieder in String konvertieren ---
      Ausgang = System.Text.Encoding.Unicode.GetString(Text)
      IstBeschäftigt = False
    Catch ex As Exception
      WriteError("Sub Decrypt", ex)
      IstBeschäftigt = False
    Finally
      Schlüssel = Nothing
      Text = Nothing
      Schlüssel = Nothing
      Text = Nothing
    End Try
  End Sub

  Private Sub CheckBytes()
    Try
      Dim UB As Int32
      Dim str As String = ChrW(1) & ChrW(1)
      UB = Eingang.IndexOf(str, StringComparison.CurrentCulture)
      If UB > -1 Then Eingang = Eingang.Remove(UB)

      str = ""
      UB = Eingang.IndexOf(str, StringComparison.CurrentCulture)
      If UB > 0 Then Eingang = Eingang.Remove(UB)

    Catch ex As Exception
      WriteError("Sub CheckBytes", ex)
    End Try

  End Sub

  Private Function GetGUID() As String
    '--- Result ---
    GetGUID = String.Empty
    Try
      GetGUID = System.Guid.NewGuid.ToString
    Catch ex As Exception
      WriteError("Function GetGUID", ex)
    End Try
  End Function

  ''' <summary>
  ''' Result of Is_File_Encrypted: no plain text marker found, the file is encrypted
  ''' </summary>
  Friend Enum Encryption As Int32
    ENCRYPTED = 0
  End Enum

  ''' <summary>
  ''' Is_File_Encrypted, Tests if File on Inipath is Encrrypted
  ''' </summary>
  ''' <param name="Inipath">Path to an xml or ini file</param>
  ''' <returns>1, if a plain text marker is found in Inipath, 0 if not, -99 on error</returns>
  Friend Function Is_File_Encrypted(ByVal Inipath As String, ByVal enc As System.Text.Encoding) As Int32
    Try
      If enc Is Nothing Then
        enc = System.Text.Encoding.GetEncoding(1252)
      End If

      Dim Total As String = MyParent._Writer.ReadText(Inipath, IO.FileMode.Open, enc)
      '--- is it encrypted ? ---
      Dim Anfang As Int32 = Total.IndexOf("<?xml", StringComparison.CurrentCulture)
      If Anfang < 0 Then Anfang = Total.IndexOf("sequence", StringComparison.CurrentCulture)
      If Anfang < 0 Then Anfang = Total.IndexOf("data", StringComparison.CurrentCulture)

      If Anfang > -1 Then
        Return 1
      Else
        Return 0
      End If

    Catch ex As Exception
      WriteError("Function Is_File_Encrypted, Inipath = " & Inipath, ex)
      Return -99
    End Try

  End Function

  ''' <summary>
  ''' Set_K2 , second keypart for encrytion
  ''' </summary>
  ''' <remarks>define a new keypart for each version if desired</remarks>
  Private Sub Set_K2()
    K2 = "<KEY_PART_3>"
  End Sub
End Class
