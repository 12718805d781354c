' Declares the Shell collection of FolderItem objects, which Folder.Items returns. It offers
' Count, indexed Item and a COM enumerator.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace Shell32
    <ComImport(), Guid("744129E0-CBE5-11CE-8350-444553540000"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation)> _
   Friend Interface FolderItems ' 3 properties, 2 methods
        ' Properties
        ReadOnly Property Count As Integer
        ReadOnly Property Application As IDispatch
        ReadOnly Property Parent As IDispatch

        ' Methods
        Function Item(ByVal index As Object) As FolderItem
        ''' <summary>
        ''' The standard enumerator DispId -4 lets late-bound enumeration find this method.
        ''' </summary>
        <DispId(-4)> _
        <TypeLibFunc(TypeLibFuncFlags.FRestricted Or TypeLibFuncFlags.FHidden)> _
        Function _NewEnum() As System.Runtime.InteropServices.ComTypes.IEnumVARIANT
    End Interface
End Namespace
