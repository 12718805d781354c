Namespace Shell32
    ''' <summary>
    ''' The shell application object ("Shell.Application"); clsUpdate opens the update zip and the
    ''' target folder through NameSpace. Member order fixes the vtable layout: the two leading
    ''' properties hold the slots before NameSpace.
    ''' </summary>
    <System.Runtime.InteropServices.ComImport(), _
     System.Runtime.InteropServices.Guid("D8F015C0-C278-11CE-A49E-444553540000"), _
     System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual), _
     System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FOleAutomation)> _
     Friend Interface IShellDispatch

        ReadOnly Property Dummi1() As Object

        ReadOnly Property Dummi2() As Object

        Function [NameSpace](ByVal vDir As Object) As Folder

    End Interface
End Namespace
