' Loads a translation table from an XML file into a DataSet and looks up texts by form name and
' control name for the selected language column. The table is keyed on its first two columns, and
' each further column is a language. The table lang_iso_code holds one row per language in the
' same order. Loading needs both the owning form, whose writer reads the XML and logs errors, and
' the file path, so initLangTbl runs again whenever either is set. Lookups fall back to the
' English column and return the marker "NV" when a key is missing or a step throws.
Option Explicit On

Imports System
Imports System.Data
Imports System.Windows.Forms

Friend Class clsSprachverwaltung
    Implements IDisposable

    'Language Class Methods : 
    '   Class Clean up
    '   WriteError
    '   New
    '      New (overload)
    '   initLangTbl
    '   GetLangVal(overload)
    '      GetLangVal2
    '   LangList
    '   CorrectChars
    '      GetCorrectChar

    '-----------------------------------Init Vars-------------------------------------------------
    Private disposed As Boolean = False
    ''' <summary>
    ''' Owning form that supplies the XML reader, the error log and the connection type; most
    ''' members throw inside their Try blocks until it is set.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Private langDS As DataSet = Nothing
    Private lng As String = String.Empty
    Private path As String = String.Empty
    Private langTbl As DataTable = Nothing
    Private isoTbl As DataTable = Nothing
    Private SpracheGefunden As Boolean = False
    ''' <summary>
    ''' Row index into isoTbl for the selected language: its column index in langTbl minus the two
    ''' key columns. It stays -99 until Sprache is set.
    ''' </summary>
    Private SprachIndex As Integer = -99
    Private ErrorCounter As Integer = 0
    '-----------------------------------------------------------------------------------------------

    '-----------------------------------Properties------------------------------------------------
    Friend Property Lng_Filename() As String
        Get
            Return path
        End Get
        Set(ByVal Value As String)
            ' Setting the path reloads the table at once, so the parent form must already be set.
            path = Value
            initLangTbl()
        End Set
    End Property
    Friend ReadOnly Property Get_ISO_Code() As String
        Get
            Try
                Get_ISO_Code = String.Empty
                With isoTbl
                    ' Throws while SprachIndex is negative or past the last ISO row; the Catch
                    ' then returns an empty string.
                    Get_ISO_Code = .Rows(SprachIndex).Item(0).ToString
                End With
            Catch ex As Exception
                WriteError("Property Get_ISO_Code", ex)
                Get_ISO_Code = String.Empty
            End Try
        End Get
    End Property
    Friend Property Sprache() As String
        Get
            Return lng
        End Get
        Set(ByVal Value As String)
            ' Precondition: langTbl must already be loaded. Example with columns FormName,
            ' ControlName, English, Deutsch: Value "Deutsch" has column index 3, so SprachIndex is
            ' 1 and Get_ISO_Code reads row 1 of the ISO table.
            lng = Value

            'Abfangen, dass im ini keine Sprache eingetragen ist (Laufzeitfehler 94)
            If lng.Trim = String.Empty Then
                lng = "English"
                MyParent._Writer.Save_Error(" --- clsSprachverwaltung, Property Sprache, lng is empty, set to 'English")
            End If

            '-------------- von CreateLoadedFile ---------------------

            SprachIndex = langTbl.Columns.IndexOf(Value) - 2

            ' On failure lng falls back to English, but SprachIndex stays negative and
            ' SpracheGefunden keeps its old value. Get_ISO_Code then logs the error and returns
            ' empty.
            If SprachIndex > -1 Then
                SpracheGefunden = True
                lng = Value
            Else
                lng = "English"
                MyParent._Writer.Save_Error(" --- clsSprachverwaltung, Property Sprache, " & Value & "  not found, set to 'English")
            End If
        End Set
    End Property
    ''' <summary>
    ''' True once the selected language has been found as a column, either at load time or through
    ''' Sprache.
    ''' </summary>
    Friend ReadOnly Property AllOk() As Boolean
        Get
            Return SpracheGefunden
        End Get
    End Property
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
    '-----------------------------------------------------------------------------------------------

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The object ends marked disposed whichever branch runs, so repeated calls do nothing
        ' more.
        Try
            If Not Me.disposed Then
                If disposing Then
                    '-----------------------------------------------                        
                    Cleanup()
                    '-----------------------------------------------                        
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Releases the DataSet and the translation table; errors are swallowed so that Dispose can
    ''' finish.
    ''' </summary>
    Private Sub Cleanup()
        Try
            '-----------------------------------------------
            If langDS IsNot Nothing Then
                langDS.Dispose()
                langDS = Nothing
            End If
            If langTbl IsNot Nothing Then
                langTbl.Dispose()
                langTbl = Nothing
            End If
            '-----------------------------------------------
        Catch ex As Exception
        End Try
    End Sub
    Friend Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prefixes the class name and passes the text to the parent form; with a Nothing exception
    ''' only the text is logged, as GetLangVal2 does for missing keys.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim Z As String
        Try
            Z = "Class clsSprachverwaltung, " & Caller
            If e Is Nothing Then
                MyParent.WriteErrorM(Z, Nothing)
                Exit Try
            End If
            Z &= ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(Z, e)
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub New()
        disposed = False
        lng = "English"
    End Sub
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            ' Assigning the parent triggers a load from the current path, so New(lngFile) followed
            ' by this assignment is enough to fill the table.
            MyParent = Value
            initLangTbl()
        End Set
    End Property
    ''' <summary>
    ''' Only stores the path; nothing is read until SetMyParent is assigned.
    ''' </summary>
    Friend Sub New(ByVal lngFile As String)
        Try
            '-----------------------------------------------
            disposed = False
            lng = "English"
            path = lngFile
            '-----------------------------------------------
        Catch ex As Exception
            WriteError("Sub New, lngFile = " & lngFile, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new DataSet on every call, replacing the previous tables. The XML must contain the
    ''' tables Sprache and lang_iso_code.
    ''' </summary>
    Private Sub initLangTbl()
        Dim ColCol(1) As DataColumn
        Try
            '-----------------------------------------------
            langDS = New DataSet
            langDS.Locale = CI
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(path, langDS, System.Text.Encoding.GetEncoding("utf-8"))
            langTbl = langDS.Tables("Sprache")
            isoTbl = langDS.Tables("lang_iso_code")
            '-------------- von CreateLoadedFile ---------------------
            If langTbl.Columns.IndexOf(lng) > 0 Then
                ' Reached only when the current language is a column after the first one; an
                ' unknown language leaves the flag as it was.
                SpracheGefunden = True
            End If
            ' The first two columns form a composite primary key, which GetLangVal2 needs for
            ' Rows.Find with a two-part key.
            ColCol(0) = langTbl.Columns(0)
            ColCol(1) = langTbl.Columns(1)
            langTbl.PrimaryKey = ColCol
            '-----------------------------------------------
        Catch ex As Exception
            WriteError("Sub initLangTbl", ex)
        Finally
            Erase ColCol
            ColCol = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Delegates to GetLangVal2. On the first missing key in the object's life it shows the
    ''' translated "Update" notice once; every later miss only raises ErrorCounter.
    ''' </summary>
    Friend Overloads Function GetLangVal(ByVal frm As String, ByVal cont As String) As String
        GetLangVal = String.Empty
        Try
            GetLangVal = GetLangVal2(frm, cont)
            If GetLangVal = "NV" Then
                If ErrorCounter < 1 Then
                    Dim NeuC As String = GetLangVal2("clsSprachverwaltung", "Update")
                    If NeuC <> "NV" Then MessageBox.Show(NeuC, _
                       GetLangVal2("General", "MessageBox Hinweis"), _
                       System.Windows.Forms.MessageBoxButtons.OK, _
                       System.Windows.Forms.MessageBoxIcon.Information)
                End If
                ErrorCounter = ErrorCounter + 1
            End If
        Catch ex As Exception
            WriteError("Function GetLangVal, frm = " & frm & ", cont = " & cont, ex)
            Return "NV"
        End Try
    End Function
    ''' <summary>
    ''' Trims both key parts, finds the row through the composite primary key and reads the cell of
    ''' the current language. A null or blank cell in that column yields the English text instead.
    ''' Returns "NV" when no row matches or any step throws.
    ''' </summary>
    Private Function GetLangVal2(ByVal frm As String, ByVal cont As String) As String
        Dim FindKey(1) As String
        Dim iDR As DataRow = Nothing
        Dim rText As String = "NV"
        Try
            frm = frm.Trim
            cont = cont.Trim
            FindKey(0) = frm
            FindKey(1) = cont
            iDR = langTbl.Rows.Find(FindKey)

            If iDR IsNot Nothing Then
                If iDR.Item(lng) Is DBNull.Value Then
                    rText = iDR.Item("English").ToString
                ElseIf iDR.Item(lng).ToString.Trim = String.Empty Then
                    rText = iDR.Item("English").ToString
                Else
                    rText = iDR.Item(lng).ToString
                End If
                ' Window titles keep their text unchanged; all other texts go through the
                ' connection-type adjustment below.
                If cont = "Me.Text" Then
                    Exit Try
                End If
                ' For a VIS connection every "UV/" is removed, e.g. "UV/VIS Scan" becomes "VIS
                ' Scan".
                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then
                    rText = rText.Replace("UV/", String.Empty)
                End If
                Exit Try
            End If
            ' Reached only when Find returned Nothing.
            rText = "NV"
            WriteError(" -- Content not found : '" & frm & "', '" & cont & "'", Nothing)
        Catch ex As Exception
            WriteError("Function GetLangVal2, frm = " & frm & ", cont = " & cont, ex)
            Return "NV"
        Finally
            Erase FindKey
            FindKey = Nothing
            iDR = Nothing
        End Try
        Return rText
    End Function
    ''' <summary>
    ''' Looks up one text in another language by swapping lng for the call and restoring it
    ''' afterwards, also after an exception. Because lng is set directly, the checks in Sprache are
    ''' skipped; an unknown column makes the cell read throw inside GetLangVal2, which then returns
    ''' "NV".
    ''' </summary>
    Friend Overloads Function GetLangVal(ByVal frm As String, ByVal cont As String, ByVal Language As String) As String
        Dim mReturn As String = "NV"
        Dim oldLang As String = lng
        Try
            Dim oldLanguage As String = lng : lng = Language
            mReturn = GetLangVal(frm, cont)
            lng = oldLanguage
        Catch ex As Exception
            WriteError("Function GetLangVal, frm = " & frm & ", cont = " & cont, ex)
        End Try
        lng = oldLang
        Return mReturn
    End Function

    ''' <summary>
    ''' Collects every column name other than FormName and ControlName. The array always keeps one
    ''' spare slot: each name goes into the last slot, the array grows by one, and the spare slot is
    ''' cut at the end. Example: FormName, ControlName, English, Deutsch give sizes 1, 2, 3, trimmed
    ''' to English and Deutsch; no language columns give an empty array.
    ''' </summary>
    Friend Function LangList() As String()
        Try
            Dim mReturn(0) As String
            Dim column As DataColumn
            For Each column In langTbl.Columns
                If column.ColumnName <> "FormName" And column.ColumnName <> "ControlName" Then
                    mReturn(mReturn.GetUpperBound(0)) = column.ColumnName
                    ReDim Preserve mReturn(mReturn.GetUpperBound(0) + 1)
                End If
            Next
            ReDim Preserve mReturn(mReturn.GetUpperBound(0) - 1)
            Return mReturn
        Catch ex As Exception
            WriteError("Function LangList", ex)
            Dim mReturn2(0) As String
            mReturn2.Initialize()
            Return mReturn2
        End Try
    End Function
    ''' <summary>
    ''' Builds a file-name friendly copy of the text one character at a time. A non-empty result
    ''' from GetCorrectChar replaces the character, and an empty result keeps it. Example: "Üb er?"
    ''' becomes "Ub_er_". A Nothing input throws and returns "___".
    ''' </summary>
    Friend Function CorrectChars(ByVal Inhalt As String) As String
        Dim ch As String
        CorrectChars = String.Empty
        Try
            For i As Integer = 0 To Inhalt.Length - 1
                ch = GetCorrectChar(Inhalt.Substring(i, 1))
                If ch = String.Empty Then
                    CorrectChars &= Inhalt.Substring(i, 1)
                Else
                    CorrectChars &= ch
                End If
            Next i
        Catch ex As Exception
            WriteError("Function CorrectChars, Inhalt = " & Inhalt, ex)
            Return "___"
        End Try
        Return CorrectChars
    End Function
    ''' <summary>
    ''' Returns the replacement for one character, or an empty string when the character stays as it
    ''' is.
    ''' </summary>
    Private Function GetCorrectChar(ByVal Character As String) As String
        Dim rChar As String = String.Empty
        Try
            '33 = "!" - 126 = "~" | deselect: otherwise Sonderzeichen removed too
            If Asc(Character) < 33 Then
                rChar = "_"
                Return rChar
            End If
            ' Characters that Windows forbids in file names, plus "!" and "^", become an
            ' underscore.
            Select Case Character
                Case Is = ChrW(34) : rChar = "_"
                Case Is = ChrW(58) : rChar = "_"
                Case Is = "?" : rChar = "_"
                Case Is = "*" : rChar = "_"
                Case Is = "\" : rChar = "_"
                Case Is = "/" : rChar = "_"
                Case Is = ">" : rChar = "_"
                Case Is = "<" : rChar = "_"
                Case Is = "|" : rChar = "_"
                Case Is = ChrW(33) : rChar = "_"
                Case Is = "^" : rChar = "_"
            End Select
            If rChar <> String.Empty Then Return rChar
            ' Accented letters map to their base letter: code 233 (é) falls in 232 To 235 and
            ' gives "e". Some symbols become "_". Code 223 (ß) expands to "ss", so the result can
            ' be longer than the input.
            Select Case Asc(Character)
                Case 242 To 246 : rChar = "o"
                Case 249 To 252 : rChar = "u"
                Case 253 To 255 : rChar = "y"
                Case 236 To 239 : rChar = "i"
                Case 232 To 235 : rChar = "e"
                Case 224 To 230 : rChar = "a"
                Case 221 To 222 : rChar = "Y"
                Case 217 To 220 : rChar = "U"
                Case 210 To 216 : rChar = "O"
                Case 204 To 207 : rChar = "I"
                Case 200 To 203 : rChar = "E"
                Case 192 To 198 : rChar = "A"
                Case 240, 241 : rChar = "_"
                Case 247, 248 : rChar = "_"
                Case 96 : rChar = "_"
                Case 127 : rChar = "_"
                Case 129 : rChar = "_"
                Case 130 : rChar = "_"
                Case 223 : rChar = "ss"
                Case 231 : rChar = "c"
                Case 199 : rChar = "C"
            End Select

        Catch ex As Exception
            WriteError("Function GetCorrectChar, Character = " & Character, ex)
            Return "_"
        End Try
        Return rChar
    End Function
End Class
