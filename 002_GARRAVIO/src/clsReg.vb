' Scans the machine-wide uninstall entries in the registry for OpenOffice and LibreOffice and
' exposes whether each was found and its recorded version. Assigning the parent form through
' SetMyParent starts the scan, so the flags and versions mean something only after that; until
' then they hold False and "---". CheckUninstallEntries walks every subkey and passes its display
' name to CheckErgebnis. CheckErgebnis updates the shared found/version fields and reads the
' version through the shared Schluessel key. That key stays open on the last entry until Dispose
' closes it.
Imports Microsoft.Win32

Friend Class clsReg

    Implements IDisposable
    Private MyParent As frmUVIS = Nothing

#Region "Felder"

    Private disposed As Boolean = False
    ''' <summary>
    ''' Shared by CheckUninstallEntries and CheckErgebnis. It first points at the uninstall root,
    ''' then at whichever entry is being examined.
    ''' </summary>
    Private Schluessel As RegistryKey = Nothing
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Private Uninstall32Path As String = String.Empty
    Private UninstallKey1 As String = String.Empty
    Private UninstallKey2 As String = String.Empty
    ''' <summary>
    ''' Results build up across entries: a later matching entry overwrites the version, and an entry
    ''' that does not match leaves the values unchanged.
    ''' </summary>
    Private HasOpenOffice As Boolean = False
    Private OpenOfficeVersion As String = String.Empty
    Private HasLibreOffice As Boolean = False
    Private LibreOfficeVersion As String = String.Empty

#End Region

#Region "Eigenschaften, Methoden"

    Friend ReadOnly Property Has_Open_Office() As Boolean
        Get
            Return HasOpenOffice
        End Get
    End Property

    Friend ReadOnly Property Has_Libre_Office() As Boolean
        Get
            Return HasLibreOffice
        End Get
    End Property

    Friend ReadOnly Property Libre_Office_Version() As String
        Get
            Return LibreOfficeVersion
        End Get
    End Property

    Friend ReadOnly Property Open_Office_Version() As String
        Get
            Return OpenOfficeVersion
        End Get
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    If Schluessel IsNot Nothing Then
                        Schluessel.Close()
                        Schluessel = Nothing
                        disposed = True
                    End If
                End If
            End If
            disposed = True
        Catch ex As Exception
            WriteError("Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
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

    Friend Sub New()
        MyBase.New()
        Try
            Uninstall32Path = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            UninstallKey1 = "DisplayName"
            UninstallKey2 = "DisplayVersion"
            OpenOfficeVersion = "---"
            LibreOfficeVersion = "---"
        Catch ex As Exception
            WriteError("Sub New, Schluessel = " & Schluessel.ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Setting the parent runs the whole registry scan synchronously. Setting it again rescans
    ''' without resetting earlier results.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
            Me.CheckUninstallEntries()
        End Set
    End Property

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim fehler As String = "Class clsReg, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(fehler, e)
        Catch exc As Exception
        End Try
    End Sub

    Private Sub CheckUninstallEntries()
        Try
            Schluessel = Registry.LocalMachine.OpenSubKey(Uninstall32Path, False)
            Dim Ergebnis As String = String.Empty
            If Schluessel IsNot Nothing Then
                Dim InUninstall As Boolean = True
                ' The names are fetched before the loop, so closing the root key on the first pass
                ' does not disturb the enumeration.
                Dim Instalationen() As String = Schluessel.GetSubKeyNames
                For i As Integer = 0 To Instalationen.GetUpperBound(0)
                    ' Schluessel is reassigned to each subkey in turn. CheckErgebnis reads
                    ' DisplayVersion through it, so it must run while Schluessel still points at
                    ' that entry.
                    ' The key held so far is closed before the next entry takes its place.
                    Dim Unterschluessel As RegistryKey = Registry.LocalMachine.OpenSubKey(Uninstall32Path & "\" & Instalationen(i), False)
                    If Schluessel IsNot Nothing Then Schluessel.Close()
                    Schluessel = Unterschluessel
                    If Schluessel IsNot Nothing Then
                        ' A missing DisplayName yields "FALSE", which contains neither product
                        ' name, so CheckErgebnis leaves the state unchanged for that entry.
                        Ergebnis = Schluessel.GetValue(UninstallKey1, "FALSE").ToString
                        ' If the subkey cannot be opened, InUninstall keeps the previous entry's
                        ' value, and the warning below follows that earlier result.
                        InUninstall = CheckErgebnis(Ergebnis)
                    End If
                    ' CheckErgebnis returns False only after catching an exception, so these lines
                    ' flag entries whose values could not be read.
                    If Not InUninstall Then
                        MyParent._Writer.Save_Message = " --- unvalid office regs : "
                        MyParent._Writer.Save_Message = " key(" & i.ToString(CI) & ") = " & Instalationen(i)
                    End If
                Next
            End If
        Catch ex As Exception
            WriteError("Sub CheckUninstallEntries, Schluessel = " & Schluessel.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Matching is ordinal and case-sensitive. A name containing "SDK" is only logged and never
    ''' counts as an installation. A name containing both product names sets both versions from the
    ''' same entry's DisplayVersion.
    ''' </summary>
    Private Function CheckErgebnis(ByVal Ergebnis As String) As Boolean
        Try
            Dim IndexSDK As Integer = Ergebnis.IndexOf("SDK", StringComparison.Ordinal)
            If IndexSDK < 0 Then
                Dim IndexOOImp As Integer = Ergebnis.IndexOf("OpenOffice", StringComparison.Ordinal)
                If IndexOOImp > -1 Then
                    Try
                        HasOpenOffice = True
                        ' Reads DisplayVersion through Schluessel, which the caller has just
                        ' pointed at this entry; a missing value gives "FALSE".
                        OpenOfficeVersion = Schluessel.GetValue(UninstallKey2, "FALSE").ToString
                    Catch ex As Exception
                        WriteError("Sub CheckErgebnis(I), Ergebnis = " & Ergebnis, ex)
                        OpenOfficeVersion = "---"
                        HasOpenOffice = False
                        Return False
                    End Try
                End If

                Dim IndexLOImp As Integer = Ergebnis.IndexOf("LibreOffice", StringComparison.Ordinal)
                If IndexLOImp > -1 Then
                    Try
                        HasLibreOffice = True
                        LibreOfficeVersion = Schluessel.GetValue(UninstallKey2, "FALSE").ToString
                    Catch ex As Exception
                        WriteError("Sub CheckErgebnis(II), Ergebnis = " & Ergebnis, ex)
                        LibreOfficeVersion = "---"
                        HasLibreOffice = False
                        Return False
                    End Try
                End If
            Else
                MyParent._Writer.Save_Message = " --- found office SDK : " & Ergebnis
            End If

            ' Runs after every call and resets a product whose version is empty or missing. For
            ' example, DisplayName "LibreOffice" with no DisplayVersion first sets
            ' LibreOfficeVersion to "FALSE", then this block turns it into "---" and sets
            ' HasLibreOffice to False.
            If OpenOfficeVersion = String.Empty Or OpenOfficeVersion = "FALSE" Then
                OpenOfficeVersion = "---"
                HasOpenOffice = False
            End If

            If LibreOfficeVersion = String.Empty Or LibreOfficeVersion = "FALSE" Then
                LibreOfficeVersion = "---"
                HasLibreOffice = False
            End If
        Catch ex As Exception
            WriteError("Sub CheckErgebnis(III), Ergebnis = " & Ergebnis, ex)
            Return False
        End Try
        Return True
    End Function

#End Region

End Class
