' The updater's job, run as GARRAVIO starts it: in the program folder, with that folder as argument.
Public Class UpdaterTests

    ' Writes the new GARRAVIO.exe.update: a small program that leaves started.txt in its working folder.
    Private Shared Sub NeuesProgramm(ByVal ordner As String)
        ' AssemblyBuilderAccess.Save writes the assembly into ordner. The emitted Main writes
        ' started.txt with a relative path, so the file lands in the current folder of the started
        ' program.
        Dim ab As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("GARRAVIO"), AssemblyBuilderAccess.Save, ordner)
        Dim tb As TypeBuilder = ab.DefineDynamicModule("GARRAVIO", "GARRAVIO.exe").DefineType("Programm")
        Dim main As MethodBuilder = tb.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static)
        Dim il As ILGenerator = main.GetILGenerator()
        il.Emit(OpCodes.Ldstr, "started.txt")
        il.Emit(OpCodes.Ldstr, "neu")
        il.Emit(OpCodes.Call, GetType(File).GetMethod("WriteAllText", {GetType(String), GetType(String)}))
        il.Emit(OpCodes.Ret)
        tb.CreateType()
        ' The program gets an entry point, so it can run as an executable when the updater starts
        ' it.
        ab.SetEntryPoint(main)
        ab.Save("GARRAVIO.exe")
        ' The assembly is saved under the name GARRAVIO.exe and then renamed. The update file the
        ' updater consumes is GARRAVIO.exe.update.
        File.Move(Path.Combine(ordner, "GARRAVIO.exe"), Path.Combine(ordner, "GARRAVIO.exe.update"))
    End Sub

    ' Starts the updater in the program folder, with that folder as argument, and waits for it.
    Private Shared Sub Aktualisiere(ByVal ordner As String)
        ' The folder is passed in quotes, so a path with spaces stays one argument. The executable
        ' started is the updater assembly's own file.
        Dim start As New ProcessStartInfo(GetType(uvvis_webupdater.uvvis_webupdater).Assembly.Location, """" & ordner & """")
        start.WorkingDirectory = ordner
        ' With UseShellExecute off, WorkingDirectory becomes the working folder of the updater
        ' process.
        start.UseShellExecute = False
        Using p As Process = Process.Start(start)
            ' WaitForExit returns False if the updater has not exited within 120000 ms (two
            ' minutes), which fails the test.
            Assert.True(p.WaitForExit(120000))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateReplacesTheProgramCopiesTheAuxiliaryFilesAndStartsIt()
        ' Each run gets a fresh random folder, which Finally deletes with all its files.
        Dim ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(ordner, "auxilliary"))
        Try
            NeuesProgramm(ordner)
            Dim neu As Byte() = File.ReadAllBytes(Path.Combine(ordner, "GARRAVIO.exe.update"))
            ' GARRAVIO.exe and lang.xml hold "alt", so their copies ending in .old prove that the
            ' old versions were kept. The auxilliary copy holds "neu".
            File.WriteAllText(Path.Combine(ordner, "GARRAVIO.exe"), "alt")
            File.WriteAllText(Path.Combine(ordner, "lang.xml"), "alt")
            File.WriteAllText(Path.Combine(ordner, "auxilliary", "lang.xml"), "neu")

            Aktualisiere(ordner)

            Assert.Equal(neu, File.ReadAllBytes(Path.Combine(ordner, "GARRAVIO.exe")))
            Assert.Equal("alt", File.ReadAllText(Path.Combine(ordner, "GARRAVIO.exe.old")))
            Assert.False(File.Exists(Path.Combine(ordner, "GARRAVIO.exe.update")))
            Assert.Equal("neu", File.ReadAllText(Path.Combine(ordner, "lang.xml")))
            Assert.Equal("alt", File.ReadAllText(Path.Combine(ordner, "lang.xml.old")))
            Dim log As String = File.ReadAllText(Path.Combine(ordner, "updater.log"))
            Assert.Contains("- auxilliary file lang.xml copied", log)
            Assert.Contains("- update OK", log)
            ' started.txt with "neu" shows that the updater ran the new program, in the program
            ' folder.
            Assert.Equal("neu", File.ReadAllText(Path.Combine(ordner, "started.txt")))
        Finally
            Directory.Delete(ordner, True)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutAnUpdateFileTheProgramStaysAndIsStarted()
        Dim ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(ordner)
        Try
            NeuesProgramm(ordner)
            ' The program is renamed from .update to GARRAVIO.exe, so the folder holds no update
            ' file when the updater starts.
            File.Move(Path.Combine(ordner, "GARRAVIO.exe.update"), Path.Combine(ordner, "GARRAVIO.exe"))
            Dim alt As Byte() = File.ReadAllBytes(Path.Combine(ordner, "GARRAVIO.exe"))

            Aktualisiere(ordner)

            Assert.Equal(alt, File.ReadAllBytes(Path.Combine(ordner, "GARRAVIO.exe")))
            Assert.Equal("neu", File.ReadAllText(Path.Combine(ordner, "started.txt")))
        Finally
            Directory.Delete(ordner, True)
        End Try
    End Sub
End Class
