' Declares three linked Shell automation interfaces for one shell item and the actions on it. A
' FolderItem reports its name, path, type, size and flags. Verbs returns a FolderItemVerbs
' collection, whose Item gives a FolderItemVerb that DoIt runs. InvokeVerb runs a verb straight
' from the item instead. GetLink and GetFolder come back only as untyped IDispatch.
Imports System.Runtime.InteropServices

Namespace Shell32
    ''' <summary>
    ''' Member order must match the native vtable layout of the dual interface.
    ''' </summary>
    <ComImport(), Guid("FAC32C80-CBE4-11CE-8350-444553540000"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation)> _
Friend Interface FolderItem ' 13 properties, 2 methods
        ' Properties
        ReadOnly Property Application As IDispatch
        ReadOnly Property Parent As IDispatch
        ''' <summary>
        ''' Name and ModifyDate have setters, so assigning them writes through to the shell item
        ''' rather than to a local copy.
        ''' </summary>
        Property Name As String
        ReadOnly Property Path As String
        ReadOnly Property GetLink As IDispatch
        ReadOnly Property GetFolder As IDispatch
        ReadOnly Property IsLink As Boolean
        ReadOnly Property IsFolder As Boolean
        ReadOnly Property IsFileSystem As Boolean
        ReadOnly Property IsBrowsable As Boolean
        Property ModifyDate As Date
        ReadOnly Property Size As Integer
        ReadOnly Property Type As String

        ' Methods
        Function Verbs() As FolderItemVerbs
        ''' <summary>
        ''' The verb is passed as Object, so it is marshalled as a VARIANT.
        ''' </summary>
        Sub InvokeVerb(ByVal vVerb As Object)
    End Interface
    <ComImport(), Guid("08EC3E00-50B0-11CF-960C-0080C7F4EE85"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation)> _
Friend Interface FolderItemVerb ' 3 properties, 1 method
        ' Properties
        ReadOnly Property Application As IDispatch
        ReadOnly Property Parent As IDispatch
        ReadOnly Property Name As String

        ' Methods
        Sub DoIt()
    End Interface
    <ComImport(), Guid("1F8352C0-50B0-11CF-960C-0080C7F4EE85"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation)> _
Friend Interface FolderItemVerbs ' 3 properties, 2 methods
        ' Properties
        ReadOnly Property Count As Integer
        ReadOnly Property Application As IDispatch
        ReadOnly Property Parent As IDispatch

        ' Methods
        Function Item(ByVal index As Object) As FolderItemVerb
        ''' <summary>
        ''' DispId -4 is the standard enumerator id, so late-bound For Each over the verbs reaches
        ''' this IEnumVARIANT, and the restricted and hidden flags keep it out of type browsers.
        ''' </summary>
        <TypeLibFunc(TypeLibFuncFlags.FRestricted Or TypeLibFuncFlags.FHidden), DispId(-4)> _
        Function _NewEnum() As System.Runtime.InteropServices.ComTypes.IEnumVARIANT
    End Interface
End Namespace
