' Wraps the native netCDF C library so the rest of the program can create, define, fill, read and
' close netCDF files through calls on one object. The object keeps the current file id, variable
' id, dimension id, external type and dimension count in fields, so calls must follow the
' library's own order. CDF_Create or CDF_Open sets the file id. CDF_DefDim, CDF_DefVar and
' CDF_PutTextATT work in define mode, CDF_EndDef switches to data mode, the Put and Get methods
' then move data, and CDF_Close ends the session. Methods report failures instead of throwing: a
' nonzero native status becomes a text block logged through the parent form's writer under the
' current path, and an exception goes to the parent's WriteErrorM. Reads return zero-filled arrays
' or marker values on failure, so callers must check the returned numbers.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices

Friend Class clsNetCDF
    Implements IDisposable

    ''' <summary>
    ''' Invariant culture for every number written into log text, so ids and values read the same
    ''' under any regional setting.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Set by Dispose(Boolean) and read through IsDisposed. No other member checks it, so calls
    ''' after disposal still reach the native library.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Scratch buffer that each failing method rebuilds from the start before handing it to the log
    ''' writer.
    ''' </summary>
    Private ErrorText As String = String.Empty
    ''' <summary>
    ''' Path of the file last passed to CDF_Create or CDF_Open. Every failure log entry is filed
    ''' under it, so entries made before either call carry an empty path.
    ''' </summary>
    Private PresentPath As String = String.Empty
    ''' <summary>
    ''' Filled from the library's own version string when the parent is assigned through
    ''' SetMyParent.
    ''' </summary>
    Private DLLVersion As String = String.Empty
    ''' <summary>
    ''' Form that receives all error output. Until SetMyParent is assigned, logging attempts raise
    ''' exceptions that end up swallowed in WriteError.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Status of the most recent native call, where 0 means success. Catch blocks pass its last
    ''' value to CDF_Get_Error_Text, so the text there can describe an earlier call than the one
    ''' that threw.
    ''' </summary>
    Private error_status As Integer
    ''' <summary>
    ''' Native handle of the open file, -1 until CDF_Create or CDF_Open succeeds. Every native call
    ''' in the class uses it.
    ''' </summary>
    Private cdfid As Integer = -1
    ''' <summary>
    ''' Current variable id. CDF_DefVar and CDF_DefVar2 write it, and CDF_PutTextATT and all Put
    ''' methods address it.
    ''' </summary>
    Private varid As Integer = 0
    ''' <summary>
    ''' External type and dimension count for the next CDF_DefVar or CDF_DefVar2. They keep their
    ''' values until reassigned, so each definition uses whatever was set last.
    ''' </summary>
    Private xtype As Integer = 0
    Private dimensionen As Integer = 0
    ''' <summary>
    ''' Last dimension id written by CDF_DefDim or DIM_ID. CDF_DefVar passes it as its dimension
    ''' list, so it uses whichever dimension was defined or assigned most recently.
    ''' </summary>
    Private dimid As Integer = 0

    Friend ReadOnly Property DLL_Version() As String
        Get
            Return DLLVersion
        End Get
    End Property

    Friend WriteOnly Property X_Type() As Integer
        Set(ByVal Value As Integer)
            xtype = Value
        End Set
    End Property

    Friend WriteOnly Property Dimensions() As Integer
        Set(ByVal Value As Integer)
            dimensionen = Value
        End Set
    End Property

    Friend Property DIM_ID() As Integer
        Get
            Return dimid
        End Get
        Set(ByVal Value As Integer)
            dimid = Value
        End Set
    End Property

    Friend Property CDF_ID() As Integer
        Get
            Return cdfid
        End Get
        Set(ByVal Value As Integer)
            cdfid = Value
        End Set
    End Property

    Friend Property VAR_ID() As Integer
        Get
            Return varid
        End Get
        Set(ByVal Value As Integer)
            varid = Value
        End Set
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ''' <summary>
    ''' Standard dispose pattern. With disposing True it clears the three text fields, and in every
    ''' case the object is marked disposed. No native resource is released here, so an open file
    ''' must be closed with CDF_Close before disposal.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try

            If disposed = False Then

                If disposing = True Then

                    ErrorText = String.Empty
                    PresentPath = String.Empty
                    DLLVersion = String.Empty
                    disposed = True

                End If

            End If
            ' Marks the object disposed on the finalizer path too, where disposing is False and
            ' nothing is cleared.
            disposed = True

        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " + disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public entry of the dispose pattern. It runs the managed cleanup, and any exception is
    ''' routed to WriteError rather than thrown to the caller.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            ' Once Dispose has run, the finalizer has nothing left to do, so it is skipped.
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when Dispose was never called. Exceptions are swallowed because a finalizer must
    ''' not throw.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            Dispose(False)
            MyBase.Finalize()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Central exception sink for every Catch block in the class. It prefixes the caller label to
    ''' the exception text and passes both to the parent form. Any failure inside, such as a parent
    ''' that is still Nothing, is swallowed, so error handling never raises a second exception.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        '%CLS: clsLogWriter
        '%SUB: WriteError
        '%PARAM: Caller ist der Name der Subroutine, aus der der Error-Handler aufgerufen wurde
        '%PARAM: e wird von der catch-Anweisung durchgereicht
        Try
            Dim ErrTxt As String
            ErrTxt = "Class clsLogWriter, " + Caller + Chr(13) + Chr(10) + _
                     e.ToString
            MyParent.WriteErrorM(ErrTxt, e)

        Catch ex As Exception
            'Nichts
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the parent unset; SetMyParent must be assigned before any method can report errors.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        Try
            disposed = False

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Although named like a method, this is a property: the getter returns the parent and the
    ''' setter wires up logging.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ' Assigning the parent also reads the library version, so this is the first native
            ' call the object makes. If it fails, the error already goes to the new parent.
            DLLVersion = CDF_Get_Version()
        End Set
    End Property

    ''' <summary>
    ''' Writes a text attribute on the current variable id, so it must run in define mode, after
    ''' CDF_Create and before CDF_EndDef. Null, empty or blank text is stored as not_set, so the
    ''' attribute always exists with a non-empty value.
    ''' </summary>
    Friend Sub CDF_PutTextATT(ByVal Value As String, ByVal Att_Name As String)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutTextATT
        '%PARAM: Value ist der zu speichernde Wert
        '%PARAM: Att_Name WIRD in Variable ID geschrieben
        Try
            Dim Length As Integer
            If Value Is Nothing Then
                Value = "not_set"
            End If

            ' A whitespace-only value also becomes not_set; for example, three spaces give the
            ' seven-character attribute not_set. Any other text is written untrimmed, with its
            ' leading and trailing blanks.
            If Value.Trim = String.Empty Then
                Value = "not_set"
            End If

            ' Length is counted in characters and passed to the library as a native size; for
            ' example, mg/l gives 4.
            Length = Len(Value)

            ' The attribute is written under the current varid. A global attribute needs VAR_ID
            ' set to the library's global id, NC_GLOBAL (-1), before the call.
            error_status = NativeMethods.nc_Put_Att_Text(cdfid, varid, Att_Name, New IntPtr(Length), Value)

            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutTextATT" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "ATT_NAME = " + Att_Name + ", VALUE = " + Value.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI) + ", VATR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutTextATT, " + _
                               "Value = " + Value + ", " + _
                            "Att_Name = " + Att_Name + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole variable id into a single Single, so it fits scalar variables. On a native
    ''' error or an exception the result stays 0, which can only be told apart from a stored zero
    ''' through the log.
    ''' </summary>
    Friend Function CDF_GetFloat(ByVal id As Integer) As Single
        '%CLS: clsNetCDF
        '%FUNC: CDF_GetFloat
        '%PARAM: id ist eine VAR_ID
        '%RETURN: Gelesener Wert als Float-Wert
        Dim myValue As Single = 0
        Try
            error_status = NativeMethods.nc_Get_Var_Float(cdfid, id, myValue)
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetFloat" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI) + _
                            ", ID = " + id.ToString(CI) + _
                            Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Function CDF_GetFloat, " + _
                               "id = " + id.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
        Return myValue
    End Function

    ''' <summary>
    ''' Array read. Element 0 is passed, so the library fills consecutive values from there, and
    ''' Length must be at least the variable's element count. Length 0 gives an empty array with no
    ''' element 0, so the call raises an exception that is logged, and the empty array is returned.
    ''' On a native error the array comes back all zeros.
    ''' </summary>
    Friend Function CDF_GetFloat(ByVal id As Integer, _
                                 ByVal Length As Integer) As Single()
        '%CLS: clsNetCDF
        '%FUNC: CDF_GetFloat
        '%PARAM: id ist eine VAR_ID
        '%PARAM: Length bestimmt die Kapazität der Rückgabevariablen
        '%RETURN: Gelesener Wert als Float-Wert
        Dim myValue(Length - 1) As Single
        Try
            error_status = NativeMethods.nc_Get_Var_Float(cdfid, id, myValue(0))
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetFloat" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI) + _
                            ", ID = " + id.ToString(CI) + _
                            Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Function CDF_GetFloat, " + _
                               "id = " + id.ToString(CI) + ", " + _
                               "Length = " + Length.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
        Return myValue
    End Function

    ''' <summary>
    ''' Tests whether attname exists on variable myvarid or on the global id. It returns True only
    ''' when the native lookup returns status 0. A missing attribute is logged as a failure and
    ''' gives False, as does any exception.
    ''' </summary>
    Friend Function CDF_HasAtt(ByVal attname As String, ByVal myvarid As Integer) As Boolean
        '%CLS: clsNetCDF
        '%FUNC: CDF_HasAtt
        '%PARAM: atname ist der Name des Att.
        '%PARAM: idvar ist eine VAR_ID
        '%RETURN: Booleanter Wert, True in allen Fällen, in denen die Abfrage technisch funktioniert, sonst false
        Dim retval As Boolean = False
        Dim tmpid As Integer

        Try
            ' The preset id is never inspected afterwards; the result rests on the status alone.
            tmpid = 10
            error_status = NativeMethods.nc_Inq_AttId(cdfid, myvarid, attname, tmpid)
            If error_status <> 0 Then
                retval = False
                ErrorText = "Function CDF_HasAtt" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "ATT_NAME = " + attname + ", VALUE = " + retval.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI) + ", VAR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
                ' Exit Try skips the retval = True below, so the function returns False.
                Exit Try
            End If
            retval = True

        Catch ex As Exception
            'UNTYPISCH: nichts machen, jede Exception ist OK
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' Tests whether a named dimension exists in the open file. The id is preset to -1, so True
    ''' needs both a zero status and a non-negative id from the library. A miss is logged, and an
    ''' exception also gives False.
    ''' </summary>
    Friend Function CDF_HasDim(ByVal DimName As String) As Boolean
        '%CLS: clsNetCDF
        '%FUNC: CDF_HasDim
        '%PARAM: DimName ist der Name des Dimensions.
        '%RETURN: Booleanter Wert, True in allen Fällen, in denen die Abfrage technisch funktioniert, sonst false
        Dim retval As Boolean = False
        Dim tmpid As Integer

        Try
            tmpid = -1
            error_status = NativeMethods.nc_Inq_DimId(cdfid, DimName, tmpid)
            If error_status <> 0 Then
                retval = False
                ErrorText = "Function CDF_HasDim" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "DIM_NAME = " + DimName + ", VALUE = " + retval.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
                ' Leaves with retval still False and skips the id check.
                Exit Try
            End If
            If tmpid > -1 Then
                retval = True
            End If
        Catch ex As Exception
            'UNTYPISCH: nichts machen, jede Exception ist OK
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' Same read as the Single array overload, widened to Double element by element. The copy also
    ''' runs after a native error, so a failure yields Length zeros rather than an empty array.
    ''' </summary>
    Friend Function CDF_GetFloat2(ByVal id As Integer, _
                                  ByVal Length As Integer) As Double()
        '%CLS: clsNetCDF
        '%FUNC: CDF_GetFloat2
        '%PARAM: id ist eine VAR_ID
        '%PARAM: Length bestimmt die Kapazität der Rückgabevariablen
        '%RETURN: Gelesener Wert als Float-Wert
        Dim myValue(Length - 1) As Single
        Dim myValue2(Length - 1) As Double
        Dim i As Integer
        Try
            error_status = NativeMethods.nc_Get_Var_Float(cdfid, id, myValue(0))
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetFloat2" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "ID = " + id.ToString(CI) + ", LENGTH = " + Length.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", VAR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If
            ' Each Single converts exactly to Double, so the stored float error stays visible; for
            ' example, 0.1F becomes 0.100000001490116, not 0.1.
            For i = 0 To Length - 1
                myValue2(i) = myValue(i)
            Next

        Catch ex As Exception
            WriteError("Function CDF_GetFloat2, " + _
                               "id = " + id.ToString(CI) + ", " + _
                               "Length = " + Length.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
        Return myValue2
    End Function

    ''' <summary>
    ''' Reads a signed-byte variable into Byte storage, so negative values come back as their two's
    ''' complement bit patterns; for example, -1 reads as 255 and -128 as 128. Callers that need
    ''' signed values must convert them. Length and failure rules match the float array reads.
    ''' </summary>
    Friend Function CDF_GetSignedBytes(ByVal id As Integer, _
                                       ByVal Length As Integer) As Byte()
        '%CLS: clsNetCDF
        '%FUNC: CDF_GetSignedBytes
        '%PARAM: id ist eine VAR_ID
        '%PARAM: Length bestimmt die Kapazität der Rückgabevariablen
        '%RETURN: Gelesene Werte als ein Byte-Array
        Dim myValue(Length - 1) As Byte
        Try
            error_status = NativeMethods.nc_Get_Var_sChar(cdfid, id, myValue(0))
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetSignedBytes" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "ID = " + id.ToString(CI) + ", LENGTH = " + Length.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", VAR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Function CDF_GetSignedBytes, " + _
                               "id = " + id.ToString(CI) + ", " + _
                               "Length = " + Length.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
        Return myValue
    End Function

    ''' <summary>
    ''' Reads an unsigned-byte variable, where values 0 to 255 map directly onto the Byte array.
    ''' Length and failure rules match the float array reads.
    ''' </summary>
    Friend Function CDF_GetBytes(ByVal id As Integer, _
                                 ByVal Length As Integer) As Byte()
        '%CLS: clsNetCDF
        '%FUNC: CDF_GetBytes
        '%PARAM: id ist eine VAR_ID
        '%PARAM: Length bestimmt die Kapazität der Rückgabevariablen
        '%RETURN: Gelesene Werte als ein Byte-Array
        Dim myValue(Length - 1) As Byte
        Try
            error_status = NativeMethods.nc_Get_Var_uChar(cdfid, id, myValue(0))
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetBytes" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "ID = " + id.ToString(CI) + ", LENGTH = " + Length.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", VAR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Function CDF_GetBytes, " + _
                               "id = " + id.ToString(CI) + ", " + _
                               "Length = " + Length.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
        Return myValue
    End Function

    ''' <summary>
    ''' Looks up a variable id by name and returns it as a Single. A failed lookup is logged and
    ''' returns -999999999, which rounds to -1.0E+09 as a Single. That is the same value the
    ''' exception path returns, so callers can test for one marker. Ids up to 16777216 convert
    ''' exactly.
    ''' </summary>
    Friend Function CDF_GetVarID(ByVal VarName As String) As Single
        '%CLS:clsNetCDF
        '%FUNC:CDF_GetVarID
        '%PARAM:VarName ist der Name der VAR_ID
        '%RETURN:VAR_ID-Wert als Float-Wert
        Dim myValue As Integer
        Try
            myValue = 0
            error_status = NativeMethods.nc_Inq_VarId(cdfid, VarName, myValue)
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetVarID" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_NAME = " + VarName + ", VALUE = " + myValue.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", VAR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
                ' The marker is assigned after logging, so the log shows whatever id value the
                ' library left, normally the preset 0.
                myValue = -999999999
            End If
            ' Integer to Single is a widening conversion, so Option Strict allows the implicit
            ' return.
            Return myValue

        Catch ex As Exception
            WriteError("Sub Sub CDF_GetVarID, " + _
                               "VarName = " + VarName + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
            Return (-1.0E+09F)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a dimension id by name. The return type, marker value and exception value follow
    ''' the same rules as CDF_GetVarID.
    ''' </summary>
    Friend Function CDF_GetDimID(ByVal DimName As String) As Single
        '%CLS:clsNetCDF
        '%FUNC:CDF_GetDimID
        '%PARAM:DimName ist der Name der DIM_ID
        '%RETURN:DIM_ID-Wert als Float-Wert
        Dim myValue As Integer
        Try
            myValue = 0
            error_status = NativeMethods.nc_Inq_DimId(cdfid, DimName, myValue)
            If error_status <> 0 Then
                ' Dimensions whose names contain zero_point_, label_number_ or integral_number_
                ' may be absent. Their misses return the marker without a log entry, while every
                ' other miss is logged.
                If DimName.IndexOf("zero_point_", StringComparison.Ordinal) = -1 And _
                   DimName.IndexOf("label_number_", StringComparison.Ordinal) = -1 And _
                   DimName.IndexOf("integral_number_", StringComparison.Ordinal) = -1 Then
                    ErrorText = "Function CDF_GetDimID" + Chr(13) + Chr(10)
                    ErrorText = ErrorText + "DIM_NAME = " + DimName + ", VALUE = " + myValue.ToString(CI) + Chr(13) + Chr(10)
                    ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                    ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                    MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
                End If
                myValue = -999999999
            End If
            Return myValue

        Catch ex As Exception
            WriteError("Sub Sub CDF_GetDimID, " + _
                             "DimName = " + DimName + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
            Return (-1.0E+09F)
        End Try
    End Function

    ''' <summary>
    ''' Returns the length of dimension DimId. A native error gives -999999999, which is -1.0E+09 as
    ''' a Single, but an exception gives 0, so callers see two different failure values.
    ''' </summary>
    Friend Function CDF_GetDimLen(ByVal DimId As Integer) As Single
        '%CLS:clsNetCDF
        '%FUNC:CDF_GetDimLen
        '%PARAM:DimID ist die ID der Dimension
        '%RETURN:DIM_Len (Lenght) einer Float-Variable
        Dim myValue As Integer
        Dim myLength As IntPtr
        Try
            myValue = 0
            error_status = NativeMethods.nc_Inq_DimLen(cdfid, DimId, myLength)
            ' The native size arrives as an IntPtr. On a 64-bit process, ToInt32 throws
            ' OverflowException for a length above Int32.MaxValue, which lands in the Catch and
            ' returns 0.
            myValue = myLength.ToInt32
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetDimLen" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "DIM_ID = " + DimId.ToString(CI) + ", VALUE = " + myValue.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
                myValue = -999999999
            End If
            Return myValue

        Catch ex As Exception
            WriteError("Sub Sub CDF_GetDimLen, " + _
                              "DimId = " + DimId.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads a text attribute of VID as a string. It asks for the length first, fills a zeroed
    ''' buffer, and rebuilds the text byte by byte. Each byte becomes the character with the same
    ''' code; for example, byte 65 gives A and byte 228 gives U+00E4, so multi-byte encodings are
    ''' not decoded. Leading and trailing blanks are trimmed, and any failure returns whatever was
    ''' collected so far, often an empty string.
    ''' </summary>
    Friend Function CDF_GetAttText(ByVal VID As Integer, _
                                   ByVal AttName As String) As String
        '%CLS: clsNetCDF
        '%FUNC: CDF_GetAttText
        '%PARAM: VID ist eine VAR_ID, eine DIM_ID oder eine globale ID (Bezug auf das Netzwerk)
        '%PARAM: AttName ist ein NETCDF_Attribut
        '%RETURN: Gelesener Wert als String
        Dim tmpstring As New StringBuilder(1024)
        Dim byteresult() As Byte
        Dim AttLen As IntPtr
        Dim z As Integer

        Try
            ' If this lookup fails, AttLen stays zero and the buffer holds one byte. The next call
            ' overwrites this status, so only the read's error is logged.
            error_status = NativeMethods.nc_Inq_AttLen(cdfid, VID, AttName, AttLen)
            ' One byte more than the attribute holds, so the text always ends with a 0.
            ReDim byteresult(AttLen.ToInt32)
            byteresult.Initialize()

            error_status = NativeMethods.nc_Get_Att_Text(cdfid, VID, AttName, byteresult(0))
            If error_status <> 0 Then
                ErrorText = "Function CDF_GetAttText" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + VID.ToString(CI) + ", ATT_NAME = " + AttName + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

            ' The scan stops at the first zero byte, so text with an embedded zero is cut there.
            ' Exit Try leaves both the loop and the Try and falls through to the Return below.
            z = 0
            Do
                If byteresult(z) = 0 Then
                    Exit Try
                End If
                tmpstring.Append(ChrW(byteresult(z))) ' String an den Zeichenkettenoptimierer übergeben
                z = z + 1
            Loop While z < byteresult.Length

        Catch ex As Exception
            'UNTYPISCH: nichts machen, jede Exception ist OK
        End Try

        Return tmpstring.ToString.Trim
    End Function

    ''' <summary>
    ''' Writes one Single to the whole current variable, so it suits scalar variables defined with
    ''' zero dimensions. The file must be in data mode, after CDF_EndDef or CDF_Open.
    ''' </summary>
    Friend Sub CDF_PutSingle(ByVal Value As Single)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutSingle
        '%PARAM: Value wird in Variable ID geschrieben
        Try
            error_status = NativeMethods.nc_Put_Var_Float(cdfid, varid, Value)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutSingle" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE = " + Value.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutSingle, " + _
                               "Value = " + Value.ToString(CI) + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Narrows each Double to Single, then writes the array to the current variable starting at
    ''' element 0, so its length must match the variable's element count. Precision drops to about
    ''' seven digits; for example, 1.23456789 is written as 1.234568. Values beyond the Single range
    ''' become infinity.
    ''' </summary>
    Friend Sub CDF_PutSingle2(ByVal Value() As Double)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutSingle2
        '%PARAM: Value wird in Variable ID geschrieben: Array (mit Länge)
        Dim i As Integer
        Dim myValue() As Single
        Try
            ' Sized by the upper bound, so an empty input gives an empty array, and taking element
            ' 0 then raises an exception that goes to the Catch.
            ReDim myValue(Value.GetUpperBound(0))
            For i = 0 To Value.GetUpperBound(0)
                myValue(i) = CSng(Value(i))
            Next

            ' Element 0 is passed, so the library reads the variable's full element count onward
            ' from there.
            error_status = NativeMethods.nc_Put_Var_Float(cdfid, varid, myValue(0))
            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutSingle2" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE.LENGTH = " + myValue.ToString + Chr(13) + Chr(10)
                ErrorText = ErrorText + "V(0) = " + myValue(0).ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutSingle2, " + _
                               "Value.length = " + Value.Length.ToString(CI) + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Single array as is, without a copy. The length and mode rules are the same as for
    ''' the Double overload.
    ''' </summary>
    Friend Sub CDF_PutSingle2(ByVal Value() As Single)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutSingle2
        '%PARAM: Value wird in Variable ID geschrieben: Array (mit Länge)
        Try
            error_status = NativeMethods.nc_Put_Var_Float(cdfid, varid, Value(0))
            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutSingle Array" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE.LENGTH = " + Value.ToString + Chr(13) + Chr(10)
                ErrorText = ErrorText + "V(0) = " + Value(0).ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutSingle2, " + _
                               "Value.length = " + Value.Length.ToString(CI) + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Byte array into a signed-byte variable, so values 128 to 255 are stored as -128 to
    ''' -1. Element 0 is passed, so an empty array raises an exception that is logged.
    ''' </summary>
    Friend Sub CDF_PutSignedBytes(ByVal Value() As Byte)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutSignedBytes
        '%PARAM: Value wird in Variable ID geschrieben: Array (mit Länge)
        Try
            error_status = NativeMethods.nc_Put_Var_sChar(cdfid, varid, Value(0))
            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutSignedBytes" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE.LENGTH = " + Value.ToString + Chr(13) + Chr(10)
                ErrorText = ErrorText + "V(0) = " + Value(0).ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutSignedBytes, " + _
                               "Value.length = " + Value.Length.ToString(CI) + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the byte array unchanged into an unsigned-byte variable. Element 0 is passed, so an
    ''' empty array raises an exception that is logged.
    ''' </summary>
    Friend Sub CDF_PutBytes(ByVal Value() As Byte)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutBytes
        '%PARAM: Value wird in Variable ID geschrieben: Array (mit Länge)
        Try
            error_status = NativeMethods.nc_Put_Var_uChar(cdfid, varid, Value(0))
            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutBytes" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE.LENGTH = " + Value.ToString + Chr(13) + Chr(10)
                ErrorText = ErrorText + "V(0) = " + Value(0).ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + cdfid.ToString(CI)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutBytes, " + _
                               "Value.length = " + Value.Length.ToString(CI) + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    Friend Sub CDF_PutShort(ByVal Value() As Integer)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutShort
        '%PARAM: Value wird in Variable ID geschrieben: Array (mit Länge)
        Try
            error_status = NativeMethods.nc_Put_Var_Short(cdfid, varid, Value(0))
            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutShort" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE(0) = " + Value(0).ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutShort, " + _
                               "Value.length = " + Value.Length.ToString(CI) + ", " + _
                                 "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Value as the content of the current variable through the native string helper, in one
    ''' call.
    ''' </summary>
    Friend Sub CDF_PutPeakCode(ByVal Value As String)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutPeakCode
        '%PARAM: Value ist der zu speichernde Wert
        Try
            error_status = NativeMethods.nc_Put_String(cdfid, varid, Value)

            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutPeakCode" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VALUE = " + Value.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutPeakCode, " + _
                               "Value = " + Value + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds Number fixed-width records and writes them to the current variable in one call. Each
    ''' record is a three-digit index padded with 29 null characters to 32 characters. For example,
    ''' Number 2 gives 001 plus 29 nulls, then 002 plus 29 nulls, 64 characters in all. Number 0 or
    ''' less writes an empty string.
    ''' </summary>
    Friend Sub CDF_PutString32(ByVal Number As Integer)
        '%CLS: clsNetCDF
        '%SUB: CDF_PutString32
        '%PARAM: Number belegt die Anzahl der Elemente
        Dim i As Integer
        Dim NullFuellung As String
        Dim Puffer As String

        Try
            i = 0
            Puffer = String.Empty
            NullFuellung = String.Empty

            ' The padding is built once and reused for every record.
            For i = 1 To 29
                NullFuellung = NullFuellung + vbNullChar
            Next

            For i = 1 To Number
                ' Format pads with leading zeros; for example, 7 becomes 007.
                Puffer = Puffer + Format(i, "000") + NullFuellung
            Next

            error_status = NativeMethods.nc_Put_String(cdfid, varid, Puffer)

            If error_status <> 0 Then
                ErrorText = "Sub CDF_PutString32" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", NUMBER = " + Number.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_PutString32, " + _
                               "Number = " + Number.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Defines a variable in the current file from the stored type, dimension count and single
    ''' stored dimension id. The new id goes into varid, so the following attribute and Put calls
    ''' address this variable. It must run in define mode.
    ''' </summary>
    Friend Sub CDF_DefVar(ByVal varname As String)
        Try
            error_status = NativeMethods.nc_Def_Var(cdfid, varname, xtype, dimensionen, dimid, varid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_DefVar" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VAR_NAME = " + varname + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", XTYPE = " + xtype.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "DIM_ID = " + dimid.ToString(CI) + ", DIMENSIONS = " + dimensionen.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_DefVar, " + _
                               "varname = " + varname + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Two-dimensional variant. Dimension ids ID1 and ID2 are packed into an eight-character
    ''' string, each id as one character followed by three null characters, and that string goes
    ''' where CDF_DefVar passes the single dimension id. With Dimensions set to 2, the library reads
    ''' both ids, first ID1 and then ID2.
    ''' </summary>
    Friend Sub CDF_DefVar2(ByVal varname As String, _
                           ByVal ID1 As Integer, _
                           ByVal ID2 As Integer)
        '%CLS: clsNetCDF
        '%SUB:CDF_DefVar2
        '%PARAM:varname ist der zu speichernde Wert für die Variable ID 
        '%PARAM:ID1 ist die erste Input-ID
        '%PARAM:ID2 ist die letzte Input-Variable ID
        Dim mydimarr As String
        Try
            mydimarr = Chr(ID1) + vbNullChar + vbNullChar + vbNullChar + _
                       Chr(ID2) + vbNullChar + vbNullChar + vbNullChar

            error_status = NativeMethods.nc_Def_Var(cdfid, varname, xtype, dimensionen, mydimarr, varid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_DefVar2" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "VAR_ID = " + varid.ToString(CI) + ", VAR_NAME = " + varname + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", XTYPE = " + xtype.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "DIM_ID = " + dimid.ToString(CI) + ", DIMENSIONS = " + dimensionen.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_DefVar2, " + _
                               "varname = " + varname + ", " + _
                               "ID1 = " + ID1.ToString(CI) + ", " + _
                               "ID2 = " + ID2.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Defines a dimension of the given length and stores its id in dimid, where CDF_DefVar picks
    ''' it up. It must run in define mode, and the length is passed as a native size.
    ''' </summary>
    Friend Sub CDF_DefDim(ByVal dimname As String, _
                          ByVal length As Integer)
        '%CLS: clsNetCDF
        '%SUB: CDF_DefDim
        '%PARAM: dimname ist eine DIM_ID
        Try
            error_status = NativeMethods.nc_Def_Dim(cdfid, dimname, New IntPtr(length), dimid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_DefDim" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + ", DIM_NAME = " + dimname + Chr(13) + Chr(10)
                ErrorText = ErrorText + "DIM_ID = " + dimid.ToString(CI) + ", LENGTH = " + length.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_DefDim, " + _
                               "dimname = " + dimname + ", " + _
                               "length = " + length.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the file; the library leaves define mode first if the file is still in it. cdfid
    ''' keeps its old value afterwards, so a later call without a new CDF_Open or CDF_Create fails
    ''' in the library and is logged.
    ''' </summary>
    Friend Sub CDF_Close()
        '%CLS: clsNetCDF
        '%SUB: CDF_Close
        Try
            error_status = NativeMethods.nc_Close(cdfid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_Close" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_Close, " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves define mode. After this, the Put methods can write data, but dimensions, variables
    ''' and attributes can no longer be added in this session.
    ''' </summary>
    Friend Sub CDF_EndDef()
        '%CLS: clsNetCDF
        '%SUB: CDF_EndDef
        Try
            error_status = NativeMethods.nc_EndDef(cdfid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_EndDef" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(PresentPath, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_EndDef, " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new file at Path and stores its handle in cdfid. The new file starts in define
    ''' mode, so dimensions, variables and attributes come next.
    ''' </summary>
    Friend Sub CDF_Create(ByVal Path As String, _
                          ByVal Modus As Integer)
        '%CLS: clsNetCDF
        '%SUB: CDF_Create
        '%PARAM: MODUS enthält die Ziffer 1 für Read-only, 0 für Read-write, 3 für Shared-Lock
        Try
            ' The path is stored before the native call, so a failure is already logged under it,
            ' as are all later entries.
            PresentPath = Path
            error_status = NativeMethods.nc_Create(Path, Modus, cdfid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_Create" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "PATH = " + Path + ", Mode = " + CStr(Modus) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(Path, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_Create, " + _
                               "Path = " + Path + ", " + _
                                  "Modus = " + Modus.ToString(CI) + ", " + _
                                  "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens an existing file and stores its handle in cdfid. The file starts in data mode, so
    ''' reads and writes can follow directly.
    ''' </summary>
    Friend Sub CDF_Open(ByVal Path As String, _
                        ByVal Modus As Integer)
        '%CLS: clsNetCDF
        '%SUB: CDF_Open
        '%PARAM: MODUS enthält die Ziffer 1 für Read-only, 0 für Read-write, 3 für Shared-Lock
        Try
            ' The path is stored before the call, so every later log entry for this file is filed
            ' under it.
            PresentPath = Path
            error_status = NativeMethods.nc_Open(Path, Modus, cdfid)
            If error_status <> 0 Then
                ErrorText = "Sub CDF_Open" + Chr(13) + Chr(10)
                ErrorText = ErrorText + "PATH = " + Path + ", Mode = " + CStr(Modus) + Chr(13) + Chr(10)
                ErrorText = ErrorText + "CDF_ID = " + varid.ToString(CI) + Chr(13) + Chr(10)
                ErrorText = ErrorText + CDF_Get_Error_Text(error_status) + Chr(13) + Chr(10)
                MyParent._Writer.SaveNetCDFLog(Path, ErrorText)
            End If

        Catch ex As Exception
            WriteError("Sub CDF_Open, " + _
                               "Path = " + Path + ", " + _
                               "Modus = " + Modus.ToString(CI) + ", " + _
                               "Error = " + CDF_Get_Error_Text(error_status), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the library's version string through a native pointer copied as ANSI text. A failure
    ''' yields two blanks.
    ''' </summary>
    Private Function CDF_Get_Version() As String
        '%CLS: clsNetCDF
        '%FUNC: CDF_Get_Version
        '%RETURN: Version und Subversion der NetCDF32.dll
        Try
            Return Marshal.PtrToStringAnsi(NativeMethods.nc_Inq_LibVers)

        Catch ex As Exception
            WriteError("Function CDF_Get_Version", ex)
            Return "  "
        End Try
    End Function

    ''' <summary>
    ''' Turns a native status into the library's message text. Every failure path calls it,
    ''' including the Catch blocks, so it handles its own exceptions and returns a fixed text
    ''' instead of throwing.
    ''' </summary>
    Friend Function CDF_Get_Error_Text(ByVal ErrNo As Integer) As String
        '%CLS: clsNetCDF
        '%FUNC: CDF_Get_Error_Text
        '%PARAM: ErrNo enthält die Fehlernummer
        '%RETURN: Standard-NetCDF Fehlertext für die gelieferte Fehlernummer
        Try
            Return Marshal.PtrToStringAnsi(NativeMethods.nc_StrError(ErrNo))

        Catch ex As Exception
            WriteError("Sub CDF_Get_Error_Text, " + _
                              "ErrNo = " + ErrNo.ToString(CI), ex)
            Return " - error in CDF_Get_Error_Text"
        End Try
    End Function

End Class
