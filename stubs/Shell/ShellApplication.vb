' Stand-in for the Windows shell object "Shell.Application" (COM), not the real thing: there is no
' COM here. GARRAVIO compiles this file in (GARRAVIO.vbproj links it), because it implements the
' program's own shell interfaces (002_GARRAVIO/src/Shell32/*.vb, Friend). CreateObject("Shell.Application")
' finds it by its ProgId: Mono's Microsoft.VisualBasic looks through the classes of the program's
' folder for a ProgId or full name that fits. Only what clsUpdate.ShellCopy calls works:
' NameSpace(folder or zip file), Folder.Items, Folder.CopyHere(items of a zip file), which unpacks
' the zip file into the folder (System.IO.Compression). The other members of the interfaces are
' not called and throw NotSupportedException.

Namespace Shell32

    <System.Runtime.InteropServices.ProgId("Shell.Application")> _
    Friend Class ShellApplication
        Implements IShellDispatch

        Public Sub New()
        End Sub

        Public ReadOnly Property Dummi1() As Object Implements IShellDispatch.Dummi1
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Dummi2() As Object Implements IShellDispatch.Dummi2
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        ''' <summary>The folder or zip file vDir (a path) as shell folder.</summary>
        Public Function [NameSpace](ByVal vDir As Object) As Folder Implements IShellDispatch.NameSpace
            Return New ShellFolder(CStr(vDir))
        End Function

    End Class

    ''' <summary>A folder or a zip file, by its path.</summary>
    Friend Class ShellFolder
        Implements Folder

        Friend ReadOnly Pfad As String

        Friend Sub New(ByVal Pfad As String)
            Me.Pfad = Pfad
        End Sub

        Public Function Items() As FolderItems Implements Folder.Items
            Return New ShellFolderItems(Me)
        End Function

        ''' <summary>Unpacks the items of a zip file (vItem) into this folder.</summary>
        Public Sub CopyHere(ByVal vItem As Object, Optional ByVal vOptions As Object = Nothing) Implements Folder.CopyHere
            System.IO.Compression.ZipFile.ExtractToDirectory(DirectCast(vItem, ShellFolderItems).Ordner.Pfad, Pfad)
        End Sub

        Public ReadOnly Property Title() As String Implements Folder.Title
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Application() As IDispatch Implements Folder.Application
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Parent() As IDispatch Implements Folder.Parent
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property ParentFolder() As Folder Implements Folder.ParentFolder
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Function ParseName(ByVal bName As String) As FolderItem Implements Folder.ParseName
            Throw New NotSupportedException()
        End Function

        Public Sub NewFolder(ByVal bName As String, Optional ByVal vOptions As Object = Nothing) Implements Folder.NewFolder
            Throw New NotSupportedException()
        End Sub

        Public Sub MoveHere(ByVal vItem As Object, Optional ByVal vOptions As Object = Nothing) Implements Folder.MoveHere
            Throw New NotSupportedException()
        End Sub

        Public Function GetDetailsOf(ByVal vItem As Object, ByVal iColumn As Integer) As String Implements Folder.GetDetailsOf
            Throw New NotSupportedException()
        End Function

    End Class

    ''' <summary>The items of a shell folder; CopyHere takes them as a whole.</summary>
    Friend Class ShellFolderItems
        Implements FolderItems

        Friend ReadOnly Ordner As ShellFolder

        Friend Sub New(ByVal Ordner As ShellFolder)
            Me.Ordner = Ordner
        End Sub

        Public ReadOnly Property Count() As Integer Implements FolderItems.Count
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Application() As IDispatch Implements FolderItems.Application
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Parent() As IDispatch Implements FolderItems.Parent
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Function Item(ByVal index As Object) As FolderItem Implements FolderItems.Item
            Throw New NotSupportedException()
        End Function

        Public Function _NewEnum() As System.Runtime.InteropServices.ComTypes.IEnumVARIANT Implements FolderItems._NewEnum
            Throw New NotSupportedException()
        End Function

    End Class

End Namespace
