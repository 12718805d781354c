''' <summary>
''' Entry points of the netCDF C library that clsNetCDF calls to write and read the ANDI (.cdf)
''' files of scans, originals and colour measurements. The library is "netcdf.dll" on Windows;
''' under Mono the dllmap in GARRAVIO.exe.config maps it to libnetcdf.so.19. size_t parameters
''' are IntPtr, so they have the width of a pointer on 32 and 64 bit.
''' </summary>
Friend NotInheritable Class NativeMethods

    ''' <summary>
    ''' Every entry point below names this library, so changing it here changes where all of them
    ''' are loaded from.
    ''' </summary>
    Private Const NetCDF As String = "netcdf.dll"

    ''' <summary>
    ''' Private constructor: the class only groups shared declarations and is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' path goes out as an ANSI char*. On success ncidp gets the file ID that every later call
    ''' takes. Like every nc_ function here, it returns the netCDF status, where 0 means success and
    ''' any other value can be turned into text with nc_StrError.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_open", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Open(ByVal path As String, ByVal mode As Integer, ByRef ncidp As Integer) As Integer
    End Function

    ''' <summary>
    ''' A new file starts in define mode. Dimensions, variables and attributes are defined first,
    ''' then nc_EndDef switches to data mode before any nc_Put_Var call.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_create", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Create(ByVal path As String, ByVal cmode As Integer, ByRef ncidp As Integer) As Integer
    End Function

    ''' <summary>
    ''' Writes pending data and releases the ID. The ncid must not be used again after this, even if
    ''' the call reports an error.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_close", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Close(ByVal ncid As Integer) As Integer
    End Function

    ''' <summary>
    ''' Ends define mode. Variable data can only be written after this call; defining more
    ''' dimensions or variables afterwards needs define mode again.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_enddef", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_EndDef(ByVal ncid As Integer) As Integer
    End Function

    ''' <summary>
    ''' len is size_t on the C side, so it is passed as an IntPtr (for example New IntPtr(1024)).
    ''' idp receives the dimension ID that nc_Def_Var expects.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_def_dim", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Def_Dim(ByVal ncid As Integer, ByVal name As String, ByVal len As IntPtr, ByRef idp As Integer) As Integer
    End Function

    ''' <summary>One dimension: dimidsp is the dimension ID itself.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_def_var", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Def_Var(ByVal ncid As Integer, ByVal name As String, ByVal xtype As Integer, ByVal ndims As Integer, ByRef dimidsp As Integer, ByRef varidp As Integer) As Integer
    End Function

    ''' <summary>Several dimensions: the IDs come as 4 bytes each (little endian) in one string.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_def_var", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Def_Var(ByVal ncid As Integer, ByVal name As String, ByVal xtype As Integer, ByVal ndims As Integer,
                                      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalTypeRef:=GetType(SingleByteText))> ByVal dimidsp As String,
                                      ByRef varidp As Integer) As Integer
    End Function

    ''' <summary>
    ''' Finds a variable by name. A nonzero status means the name is not in the file, so callers can
    ''' use it as an existence check before reading.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_inq_varid", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Inq_VarId(ByVal ncid As Integer, ByVal name As String, ByRef varidp As Integer) As Integer
    End Function

    ''' <summary>
    ''' Looks up a dimension ID by name. Its length then comes from nc_Inq_DimLen.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_inq_dimid", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Inq_DimId(ByVal ncid As Integer, ByVal name As String, ByRef idp As Integer) As Integer
    End Function

    ''' <summary>
    ''' The length arrives as a pointer-sized value and is converted by the caller, for example with
    ''' ToInt32, before it sizes an array.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_inq_dimlen", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Inq_DimLen(ByVal ncid As Integer, ByVal dimid As Integer, ByRef lenp As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' idp receives the attribute's number among the variable's attributes. A nonzero status means
    ''' the attribute does not exist.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_inq_attid", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Inq_AttId(ByVal ncid As Integer, ByVal varid As Integer, ByVal name As String, ByRef idp As Integer) As Integer
    End Function

    ''' <summary>lenp takes the number of characters of the attribute.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_inq_attlen", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Inq_AttLen(ByVal ncid As Integer, ByVal varid As Integer, ByVal name As String, ByRef lenp As IntPtr) As Integer
    End Function

    ''' <summary>Pointer to the library's own version text (not to be freed).</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_inq_libvers", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Inq_LibVers() As IntPtr
    End Function

    ''' <summary>Pointer to the library's own error text (not to be freed).</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_strerror", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_StrError(ByVal ncerr As Integer) As IntPtr
    End Function

    ''' <summary>value is the first byte of a buffer that takes the whole attribute.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_get_att_text", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Get_Att_Text(ByVal ncid As Integer, ByVal varid As Integer, ByVal name As String, ByRef value As Byte) As Integer
    End Function

    ''' <summary>len counts characters, so the text goes out with one byte per character.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_put_att_text", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True)>
    Friend Shared Function nc_Put_Att_Text(ByVal ncid As Integer, ByVal varid As Integer, ByVal name As String, ByVal len As IntPtr,
                                           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalTypeRef:=GetType(SingleByteText))> ByVal op As String) As Integer
    End Function

    ''' <summary>ip is a single value or the first element of an array that takes the whole variable.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_get_var_float", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Get_Var_Float(ByVal ncid As Integer, ByVal varid As Integer, ByRef ip As Single) As Integer
    End Function

    ''' <summary>
    ''' ByRef Byte passes the address of the first element, so the array must hold the whole
    ''' variable. Signed chars arrive as raw bytes: -1 in the file reads as 255.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_get_var_schar", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Get_Var_sChar(ByVal ncid As Integer, ByVal varid As Integer, ByRef ip As Byte) As Integer
    End Function

    ''' <summary>
    ''' Unsigned chars arrive unchanged, one byte per value, into an array sized to the whole
    ''' variable.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_get_var_uchar", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Get_Var_uChar(ByVal ncid As Integer, ByVal varid As Integer, ByRef ip As Byte) As Integer
    End Function

    ''' <summary>
    ''' op is the first element of an array holding every value of the variable. A shorter array
    ''' lets the library read past its end.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_put_var_float", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Put_Var_Float(ByVal ncid As Integer, ByVal varid As Integer, ByRef op As Single) As Integer
    End Function

    ''' <summary>
    ''' Writes a short variable from an array of Integer (the form CDF_PutShort has), so the C
    ''' function is the one that takes int values; netCDF converts them to short.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_put_var_int", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Put_Var_Short(ByVal ncid As Integer, ByVal varid As Integer, ByRef op As Integer) As Integer
    End Function

    ''' <summary>
    ''' Writes signed chars from raw bytes: 255 in the array is stored as -1.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_put_var_schar", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Put_Var_sChar(ByVal ncid As Integer, ByVal varid As Integer, ByRef op As Byte) As Integer
    End Function

    ''' <summary>
    ''' Writes the whole variable from a byte array starting at op, one byte per value.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_put_var_uchar", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Put_Var_uChar(ByVal ncid As Integer, ByVal varid As Integer, ByRef op As Byte) As Integer
    End Function

    ''' <summary>Writes a whole char variable; op holds one byte per character, NULs included.</summary>
    <System.Runtime.InteropServices.DllImport(NetCDF, EntryPoint:="nc_put_var_text", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl, ExactSpelling:=True)>
    Friend Shared Function nc_Put_String(ByVal ncid As Integer, ByVal varid As Integer,
                                         <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalTypeRef:=GetType(SingleByteText))> ByVal op As String) As Integer
    End Function

    ''' <summary>
    ''' Hands a String to netCDF as char text with one byte per character (ISO 8859-1, as
    ''' CDF_GetAttText reads it back) and every character kept, embedded NULs included.
    ''' </summary>
    Friend NotInheritable Class SingleByteText
        Implements System.Runtime.InteropServices.ICustomMarshaler

        ''' <summary>
        ''' The one instance handed out by GetInstance. The marshaler keeps no state between calls,
        ''' so all parameters can share it.
        ''' </summary>
        Private Shared ReadOnly Instance As New SingleByteText
        ''' <summary>
        ''' Code page 28591 maps each character from U+0000 to U+00FF to one byte of the same value,
        ''' for example "Ä" to 0xC4. Characters above that range become "?" through the encoding's
        ''' default replacement.
        ''' </summary>
        Private Shared ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

        ''' <summary>
        ''' The runtime finds a custom marshaler through this shared method. The cookie is ignored.
        ''' </summary>
        Public Shared Function GetInstance(ByVal cookie As String) As System.Runtime.InteropServices.ICustomMarshaler
            Return Instance
        End Function

        ''' <summary>
        ''' Called for each ByVal String argument marked with this marshaler, before the native
        ''' call.
        ''' </summary>
        Public Function MarshalManagedToNative(ByVal ManagedObj As Object) As IntPtr Implements System.Runtime.InteropServices.ICustomMarshaler.MarshalManagedToNative
            ' A Nothing string reaches C as a null pointer.
            If ManagedObj Is Nothing Then Return IntPtr.Zero
            ' One byte per character, so the byte count equals String.Length. That is why
            ' nc_Put_Att_Text can pass the string's length as len: "abc" gives 3 bytes and len 3.
            Dim Bytes() As Byte = Latin1.GetBytes(CStr(ManagedObj))
            ' One extra byte is allocated for the terminator.
            Dim Buffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Bytes.Length + 1)
            System.Runtime.InteropServices.Marshal.Copy(Bytes, 0, Buffer, Bytes.Length)
            ' The trailing zero ends the text for C code that reads up to a NUL. Embedded NULs
            ' stay in the bytes, because U+0000 encodes to 0: "A" & Chr(0) & "B" becomes 41 00 42
            ' 00.
            System.Runtime.InteropServices.Marshal.WriteByte(Buffer, Bytes.Length, 0)
            Return Buffer
        End Function

        ''' <summary>
        ''' The runtime calls this after the native call returns, with the pointer from
        ''' MarshalManagedToNative, and the AllocHGlobal buffer is freed here. The zero pointer made
        ''' for Nothing is skipped.
        ''' </summary>
        Public Sub CleanUpNativeData(ByVal pNativeData As IntPtr) Implements System.Runtime.InteropServices.ICustomMarshaler.CleanUpNativeData
            If pNativeData <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pNativeData)
        End Sub

        ''' <summary>
        ''' Only the managed-to-native direction is used. Text comes back from netCDF through the
        ''' ByRef Byte buffer of nc_Get_Att_Text instead.
        ''' </summary>
        Public Function MarshalNativeToManaged(ByVal pNativeData As IntPtr) As Object Implements System.Runtime.InteropServices.ICustomMarshaler.MarshalNativeToManaged
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' No managed copy is made, so there is nothing to release here.
        ''' </summary>
        Public Sub CleanUpManagedData(ByVal ManagedObj As Object) Implements System.Runtime.InteropServices.ICustomMarshaler.CleanUpManagedData
        End Sub

        ''' <summary>
        ''' The native size depends on the text, so no fixed size is reported.
        ''' </summary>
        Public Function GetNativeDataSize() As Integer Implements System.Runtime.InteropServices.ICustomMarshaler.GetNativeDataSize
            Return -1
        End Function
    End Class

End Class
