' Redeclares the COM IDispatch interface as an IUnknown-based interface. Its four methods then
' take the vtable slots directly after the IUnknown ones, in this declaration order. The Shell
' interfaces in this namespace return it for Application, Parent and related objects, and callers
' reach late binding through it.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace Shell32
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("00020400-0000-0000-c000-000000000046")> _
 Friend Interface IDispatch
        ''' <summary>
        ''' PreserveSig keeps the HRESULT as the Integer return value instead of throwing, so
        ''' callers must check it for failure.
        ''' </summary>
        <PreserveSig()> _
        Function GetTypeInfoCount(<MarshalAs(UnmanagedType.U4), Out()> ByRef pctinfo As Integer) As Integer
        ''' <summary>
        ''' GetTypeInfo has no PreserveSig, so a failing HRESULT surfaces as a .NET exception and
        ''' the ITypeInfo comes back as the return value.
        ''' </summary>
        Function GetTypeInfo(<MarshalAs(UnmanagedType.U4)> ByVal iTInfo As Integer, <MarshalAs(UnmanagedType.U4)> ByVal lcid As Integer) As ITypeInfo
        <PreserveSig()> _
        Function GetIDsOfNames(ByRef riid As Guid, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPWStr)> ByVal rgsNames() As String, <MarshalAs(UnmanagedType.U4)> ByVal cNames As Integer, <MarshalAs(UnmanagedType.U4)> ByVal lcid As Integer, <MarshalAs(UnmanagedType.LPArray), Out()> ByVal rgDispId() As Integer) As Integer
        ''' <summary>
        ''' Invoke returns its raw HRESULT, and argument failures are reported through pExcepInfo
        ''' and pArgErr rather than as exceptions.
        ''' </summary>
        <PreserveSig()> _
        Function Invoke(ByVal dispIdMember As Integer, ByRef riid As Guid, <MarshalAs(UnmanagedType.U4)> ByVal lcid As Integer, <MarshalAs(UnmanagedType.U4)> ByVal dwFlags As Integer, ByRef pDispParams As ComTypes.DISPPARAMS, <Out(), MarshalAs(UnmanagedType.LPArray)> ByVal pVarResult() As Object, ByRef pExcepInfo As ComTypes.EXCEPINFO, <Out(), MarshalAs(UnmanagedType.LPArray)> ByVal pArgErr() As IntPtr) As Integer
    End Interface
End Namespace
