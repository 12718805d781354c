' The program's start and its connection to the photometer.
<Collection("Programm")>
Public Class StartTests

    <Fact>
    Public Sub StartLoadsTheLanguageFileAndCreatesTheDataFolders()
        Dim f As frmUVIS = Main()
        Assert.True(f._Software.IsLoaded)
        ' The & that marks the access key is removed before comparing, so a menu text such as
        ' &System counts as equal to System.
        Assert.Equal("System", Auf(Function() f.mnSystem.Text.Replace("&", "")))
        Assert.Equal("Measure", Auf(Function() f.mnMessen.Text.Replace("&", "")))
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "ini", "ini.xml")) OrElse
                    File.Exists(Path.Combine(Application.StartupPath, "ini\ini.xml")))
    End Sub

    <Fact>
    Public Sub ConnectFindsThePhotometerAndMeasuresTheSample()
        Probe("cell=0", "absorbance=0")
        Dim f As frmUVIS = Main()
        Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
        Probe("cell=10")
        Assert.Equal("NUV0400", f._Geraet.Seriennummer)
        Assert.Contains("NUV0400", Auf(Function() f.ToolStripStatusLabel1.Text))
        Dim Ext As String = Auf(Function()
                                    f._Com1.GoToW("546", False, False)
                                    f._Com1.GetZero()
                                    ' The zero is read while the absorbance is still 0. The
                                    ' absorbance is raised to 0.5 only after that, so the
                                    ' extinction read next should be 0.5.
                                    Probe("absorbance=0.5")
                                    Return f._Com1.GetExt()
                                End Function)
        ' Val reads the text after the first semicolon and stops at the first character that is
        ' not numeric. For 1;0.500 it reads 0.500, which gives 0.5, compared to three decimals.
        Assert.Equal(0.5, Val(Ext.Substring(Ext.IndexOf(";") + 1)), 3)
    End Sub

End Class
