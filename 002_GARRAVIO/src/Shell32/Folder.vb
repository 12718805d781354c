' Declares the Shell automation Folder interface so .NET can call a shell folder object through
' COM. Items hands back the FolderItems collection and ParseName a single FolderItem, both
' declared elsewhere in this namespace. ParentFolder walks up a level as another Folder, while
' Application and Parent come back only as IDispatch.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace Shell32
    ''' <summary>
    ''' A dual interface is bound through vtable slots in declaration order, so reordering or
    ''' inserting members would call the wrong native method.
    ''' </summary>
    <ComImport(), Guid("BBCBDE60-C3FF-11CE-8350-444553540000"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation)> _
    Friend Interface Folder ' 4 properties, 6 methods
        ' Properties
        ReadOnly Property Title As String
        ReadOnly Property Application As IDispatch
        ReadOnly Property Parent As IDispatch
        ReadOnly Property ParentFolder As Folder

        ' Methods
        Function Items() As FolderItems
        Function ParseName(ByVal bName As String) As FolderItem
        Sub NewFolder(ByVal bName As String, Optional ByVal vOptions As Object = Nothing)
        Sub MoveHere(ByVal vItem As Object, Optional ByVal vOptions As Object = Nothing)
        Sub CopyHere(ByVal vItem As Object, Optional ByVal vOptions As Object = Nothing)
        Function GetDetailsOf(ByVal vItem As Object, ByVal iColumn As Integer) As String
    End Interface
End Namespace
