' The result table (frmOnline) and what feeds it: the photometer memory, online measuring, the
' USB stick, the reports, the exports, the sample list, the originals and the result database.
<Collection("Programm")>
Public Class ResultTableTests

    ''' <summary>
    ''' Shared folder beside the program for the stick file and every export of these tests. Only
    ''' Stick and the sample-list test create it, so each export test first imports a stick file,
    ''' which makes sure the folder exists before its file is written there.
    ''' </summary>
    Private Shared ReadOnly Ordner As String = Path.Combine(Application.StartupPath, "resulttests")

    ''' <summary>Answers the next file dialog with the file name Name (full path).</summary>
    Private Shared Sub Datei(ByVal Name As String)
        ' The handler must be registered before the click that opens the dialog, because the
        ' dialog blocks that click until it is answered; every caller therefore calls Datei first
        ' and clicks afterwards, inside the same Auf block.
        Beantworte(Of Form)(Sub(d)
                                ' The file name goes into the first ComboBox whose style is
                                ' DropDown, the one that takes typed text; typing the full path
                                ' there makes the dialog's current folder irrelevant.
                                Dim Feld As ComboBox = d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                Feld.Text = Name
                                ' One predicate matches both the Save and the Open button, so the
                                ' same helper answers export dialogs and import dialogs alike.
                                d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
                            End Sub, "DialogForm")
    End Sub

    ''' <summary>Connected main window; method 101 (10 x A at 546 nm) stored in the photometer.</summary>
    Private Shared Function Verbunden() As frmUVIS
        ' The steps below run on the shared main window, so the photometer state they set carries
        ' over to any test that runs after this one.
        Dim f As frmUVIS = Main()
        ' The connecting steps run only while ConnectionType is -99; otherwise the window keeps
        ' its connection, and only the cell contents and method 101 are set again.
        If f._Geraet.ConnectionType = -99 Then
            ' Connecting starts from an empty cell reading 0, and the Meldungen timer answers the
            ' messages shown while mnVerbinden_Click runs; it is stopped right after so it cannot
            ' answer messages of the test itself.
            Probe("cell=0", "absorbance=0")
            Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
            Auf(Sub() f.mnVerbinden_Click(Nothing, EventArgs.Empty))
            Auf(Sub() t.Stop())
        End If
        ' From here on the cell holds a sample at absorbance 0.5, which every keypad measurement
        ' of method 101 reads.
        Probe("cell=10", "absorbance=0.5")
        ' Only F1 = 10 is non-zero, which matches the summary's 10 x A: absorbance 0.5 gives 10 x
        ' 0.5 = 5, the value the memory tests expect in grid column 6.
        Auf(Sub() f._Com1.SetMet(New frmUVIS.MethodParameter With {.MethodNumber = "101", .MethodName = "Nitrat", .MethodType = "0",
            .CalculationType = "0", .Wavelength1 = "546", .Wavelength2 = "0", .Wavelength3 = "0", .Wavelength4 = "0", .Unit = "mg/l",
            .Form = "NO3", .Cuvette = "10", .F0 = "0", .F1 = "10", .F2 = "0", .F3 = "0", .F4 = "0", .Range1 = "0", .Range2 = "0",
            .Decimals = "2", .Direction = "0", .Correction = "0", .Time1 = "0", .Time2 = "0"}))
        Return f
    End Function

    ''' <summary>Measurements at the photometer's keypad, one per place (method 101).</summary>
    Private Shared Sub Tastatur(ByVal ParamArray Orte() As String)
        ' Tastatur counts the lines of memory.txt before writing, so that it can tell when the new
        ' measurements have arrived; a missing file counts as 0 lines.
        Dim Speicher As String = Path.Combine(Geraeteordner, "memory.txt")
        Dim Vorher As Integer = If(File.Exists(Speicher), File.ReadAllLines(Speicher).Length, 0)
        ' keypad.txt gets one line "measure 101 <place> Anna" per place, in the order the places
        ' are given.
        File.WriteAllLines(Path.Combine(Geraeteordner, "keypad.txt"), Orte.Select(Function(o) "measure 101 " & o & " Anna").ToArray)
        ' Polls at most 50 times at 100 ms, about 5 s, until memory.txt has grown by one line per
        ' place; after that it returns without error, and the test's own assertions report the
        ' missing rows.
        For i As Integer = 1 To 50
            Thread.Sleep(100)
            If File.Exists(Speicher) AndAlso File.ReadAllLines(Speicher).Length >= Vorher + Orte.Length Then Exit For
        Next
    End Sub

    ''' <summary>The result window of a stick import (the stick program's file: serial number, four
    ''' more header lines, then memory records) with one record of 4.2 mg/l per place.</summary>
    Private Shared Function Stick(ByVal Datum As String, ByVal ParamArray Orte() As String) As frmOnline
        Directory.CreateDirectory(Ordner)
        Dim Name As String = Path.Combine(Ordner, "stick.txt")
        ' Header lines in order: serial number NUV0999 (shown later in grid column 11), "stick",
        ' the date, "records" and the record count, here Orte.Length.
        Dim Zeilen As New List(Of String) From {"NUV0999", "stick", Datum, "records", Orte.Length.ToString}
        Dim Zeit As String = DateTime.Now.ToString("HH:mm:ss")
        For i As Integer = 0 To Orte.Length - 1
            ' Each record carries the value 4.20 (shown as "4.2"), a running number starting at 1,
            ' the place, the given date and one time of day shared by all records of the file.
            Zeilen.Add("101;Nitrat;4.20;0;mg/l;NO3;" & (i + 1).ToString & ";" & Orte(i) & ";" & Datum & ";" & Zeit & ";0;Eva;0;0;;;0;0;0.420;0;0;" & Datum & ";" & Zeit & ";Eva;;")
        Next
        ' Lines are joined with CRLF and the file ends with CRLF, so the last record is a complete
        ' line as well.
        File.WriteAllText(Name, String.Join(vbCrLf, Zeilen) & vbCrLf)
        Dim f As frmUVIS = Main()
        ' An open result window is closed first, with its question answered, so that
        ' Get_Online_Window afterwards returns the window of this import and not an older one.
        If Not f.Online_Window_Is_Nothing Then Schliessen(f.Get_Online_Window)
        Auf(Sub()
                Datei(Name)
                f.mnImportStick.PerformClick()
            End Sub)
        ' The import has finished by the time the click returns, so the window returned here
        ' already shows the records.
        Return f.Get_Online_Window
    End Function

    ''' <summary>
    ''' Cell texts of one grid column, top to bottom; these tests use column 2 for the place, 3 for
    ''' the date, 6 for the value, 11 for the serial number and 13 for the tick.
    ''' </summary>
    Private Shared Function Spalte(ByVal o As frmOnline, ByVal Index As Integer) As String()
        Return Auf(Function() o.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(Index).Value.ToString).ToArray)
    End Function

    ''' <summary>Closes the window; a question (table not saved ...) is answered as closing does.</summary>
    Private Shared Sub Schliessen(ByVal o As Form)
        ' The timer is started before Close so that a question raised while closing gets answered,
        ' and stopped afterwards so it cannot answer a later message.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Auf(Sub() o.Close())
        Auf(Sub() t.Stop())
    End Sub

    ''' <summary>
    ''' Rows of the first table of the result database whose column 2 holds the place; each test
    ''' builds its place from the time of day, so older rows normally do not match it.
    ''' </summary>
    Private Shared Function Gespeichert(ByVal f As frmUVIS, ByVal Ort As String) As DataRow()
        Return Auf(Function() f._Quariria_DB_Manager.Get_Quariria_Dataset.Tables(0).Rows.Cast(Of DataRow).Where(Function(r) r(2).ToString = Ort).ToArray)
    End Function

    <Fact>
    Public Sub ReadMemoryShowsTheMeasurementsOfThePhotometer()
        Dim f As frmUVIS = Verbunden()
        ' Emptying the photometer memory first means the read shows only the two keypad
        ' measurements of this test.
        Auf(Sub() f._Com1.DelMem())
        Tastatur("Lab1", "Lab2")
        Auf(Sub() f.mnOffline.PerformClick())
        Dim o As frmOnline = f.Get_Online_Window
        Assert.Equal({"Lab1", "Lab2"}, Spalte(o, 2))
        Assert.Equal({"5", "5"}, Spalte(o, 6))
        ' Records read from the connected photometer carry the serial NUV0400, unlike the NUV0999
        ' of the stick files.
        Assert.Equal("NUV0400", Spalte(o, 11)(0))
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub OnlineMeasuringTakesTheKeypadMeasurementIntoTableAndDatabase()
        Dim f As frmUVIS = Verbunden()
        ' A place built from HHmmss differs between runs more than a second apart, so Gespeichert
        ' finds only this run's row.
        Dim Ort As String = "On" & DateTime.Now.ToString("HHmmss")
        Auf(Sub() f.mnOnline.PerformClick())
        Dim o As frmOnline = f.Get_Online_Window
        Tastatur(Ort)
        ' Online measuring shows the row after the keypad file is taken up, so the test waits up
        ' to 30 x 200 ms = 6 s for the first grid row.
        For i As Integer = 1 To 30
            If Auf(Function() o.Grid1.Rows.Count) > 0 Then Exit For
            Thread.Sleep(200)
        Next
        Assert.Equal({Ort}, Spalte(o, 2))
        ' Exactly one database row proves that the online measurement was stored once, not only
        ' shown in the table.
        Assert.Single(Gespeichert(f, Ort))
        ' cmdAbbrechen is clicked before the window is closed.
        Auf(Sub() o.cmdAbbrechen.PerformClick())
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub StickImportShowsTheRecordsOfTheStickFile()
        Dim o As frmOnline = Stick("2026-01-02", "S1", "S2", "S3")
        Assert.Equal({"S1", "S2", "S3"}, Spalte(o, 2))
        Assert.Equal({"NUV0999", "NUV0999", "NUV0999"}, Spalte(o, 11))
        Assert.Equal("4.2", Spalte(o, 6)(0))
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub ReportShowsTheStoredResults()
        Dim f As frmUVIS = Main()
        Dim Ort As String = "Rep" & DateTime.Now.ToString("HHmmss")
        ' Closing the import window leaves the stick record in the result database, where the
        ' report then finds it.
        Schliessen(Stick("2026-01-03", Ort))
        Auf(Sub() f.mnReport.PerformClick())
        Dim o As frmOnline = f.Get_Online_Window
        ' The report must show every stored row not flagged as deleted, so its grid row count has
        ' to equal the count from the dataset's filter.
        Dim Zeilen As Integer = Auf(Function() f._Quariria_DB_Manager.Get_Quariria_Dataset.Tables(0).Select("deleted = False").Length)
        Assert.Equal(Zeilen, Auf(Function() o.Grid1.Rows.Count))
        Assert.Contains(Ort, Spalte(o, 2))
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub DailyReportShowsTodaysResults()
        Dim f As frmUVIS = Main()
        Dim Heute As String = DateTime.Now.ToString("yyyy-MM-dd")
        Dim Ort As String = "Day" & DateTime.Now.ToString("HHmmss")
        ' One record is dated today and one has a fixed other date with an extra "x" in its place,
        ' so the daily report has to pick rows by date; both windows are closed before the report
        ' opens.
        Schliessen(Stick(Heute, Ort))
        Schliessen(Stick("2026-01-04", Ort & "x"))
        Auf(Sub() f.mnDailyReport.PerformClick())
        Dim o As frmOnline = f.Get_Online_Window
        Assert.Contains(Ort, Spalte(o, 2))
        Assert.DoesNotContain(Ort & "x", Spalte(o, 2))
        ' Every row's date column must equal today's date in the yyyy-MM-dd form used for the
        ' stick file.
        Assert.All(Spalte(o, 3), Sub(d) Assert.Equal(Heute, d))
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub TextExportWritesTheTickedRows()
        Dim o As frmOnline = Stick("2026-01-05", "T1", "T2")
        Dim Name As String = Path.Combine(Ordner, "export.txt")
        ' Any older export is deleted, so the file read afterwards can only have come from this
        ' click.
        If File.Exists(Name) Then File.Delete(Name)
        Auf(Sub()
                ' Unticking column 13 of the second row leaves only T1 to export: one header line
                ' plus one record makes the 2 lines expected.
                o.Grid1.Rows(1).Cells(13).Value = False
                Datei(Name)
                o.cmdText.PerformClick()
            End Sub)
        Dim Zeilen As String() = File.ReadAllLines(Name)
        Assert.Equal(2, Zeilen.Length)
        Assert.StartsWith("Number;Name;Location;", Zeilen(0))
        Assert.StartsWith("101;Nitrat;T1;2026-01-05;", Zeilen(1))
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub XmlExportWritesOneTablePerPlace()
        Dim o As frmOnline = Stick("2026-01-06", "X1", "X2")
        Dim Name As String = Path.Combine(Ordner, "export.xml")
        If File.Exists(Name) Then File.Delete(Name)
        Auf(Sub()
                ' With chkProbenort checked the XML export writes one table per place; the place
                ' names are sorted before comparing because the order of the tables is not
                ' checked.
                o.chkProbenort.Checked = True
                Datei(Name)
                o.cmdXML.PerformClick()
            End Sub)
        Dim ds As New DataSet
        ds.ReadXml(Name)
        Assert.Equal({"X1", "X2"}, ds.Tables.Cast(Of DataTable).Select(Function(t) t.Rows(0)(2).ToString).OrderBy(Function(x) x).ToArray)
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub ExcelExportSavesTheWorkbookThroughExcel()
        Dim o As frmOnline = Stick("2026-01-07", "E1", "E2")
        Dim Name As String = Path.Combine(Ordner, "export.xls")
        If File.Exists(Name) Then File.Delete(Name)
        Auf(Sub()
                Datei(Name)
                o.cmdExcel.PerformClick()
            End Sub)
        ' Reading the whole file as text is enough here, because only the presence of both places
        ' is checked.
        Dim Text As String = File.ReadAllText(Name)
        Assert.Contains("E1", Text)
        Assert.Contains("E2", Text)
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub ExcelExportInExcelFormatCopiesTheGridSheetByPlace()
        Dim f As frmUVIS = Main()
        Dim o As frmOnline = Stick("2026-01-08", "G1", "G2")
        Dim Name As String = Path.Combine(Ordner, "grid.xls")
        If File.Exists(Name) Then File.Delete(Name)
        Auf(Sub()
                o.chkProbenort.Checked = True
                ' SaveOriginalExcelFormat is switched on only for this click and off again inside
                ' the same block, so later tests start with the plain export.
                f._Office_Applications.SaveOriginalExcelFormat = True
                Datei(Name)
                o.cmdExcel.PerformClick()
                f._Office_Applications.SaveOriginalExcelFormat = False
            End Sub)
        Dim Text As String = File.ReadAllText(Name)
        ' Worksheet names appear as ss:Name attributes in the SpreadsheetML output, one sheet per
        ' place because chkProbenort is checked.
        Assert.Contains("ss:Name=""G1""", Text)
        Assert.Contains("ss:Name=""G2""", Text)
        Schliessen(o)
    End Sub

    ''' <summary>An unticked row between rows of one place takes no sheet row, and the next row goes below the last one.</summary>
    <Fact>
    Public Sub ExcelExportByPlaceKeepsEveryTickedRow()
        Dim f As frmUVIS = Main()
        Dim o As frmOnline = Stick("2026-01-11", "H1", "H1", "H1")
        Dim Name As String = Path.Combine(Ordner, "place.xls")
        If File.Exists(Name) Then File.Delete(Name)
        Auf(Sub()
                ' The middle of the three H1 rows is unticked, so two records go to the H1 sheet.
                o.Grid1.Rows(1).Cells(13).Value = False
                o.chkProbenort.Checked = True
                f._Office_Applications.SaveOriginalExcelFormat = True
                Datei(Name)
                o.cmdExcel.PerformClick()
                f._Office_Applications.SaveOriginalExcelFormat = False
            End Sub)
        Dim Mappe As New Xml.XmlDocument
        Mappe.Load(Name)
        Const SS As String = "urn:schemas-microsoft-com:office:spreadsheet"
        ' Single fails if the H1 sheet is missing or occurs twice.
        Dim Blatt As Xml.XmlElement = Mappe.GetElementsByTagName("Worksheet", SS).Cast(Of Xml.XmlElement).Single(Function(w) w.GetAttribute("Name", SS) = "H1")
        ' Three Row elements: the two ticked records and one more row, so the unticked record left
        ' no row behind.
        Assert.Equal(3, Blatt.GetElementsByTagName("Row", SS).Count)
        Schliessen(o)
    End Sub

    ''' <summary>
    ''' The program finds the LibreOffice stand-in through the uninstall entry of Mono's registry
    ''' (stubs/Office/registry, set by build.sh).
    ''' </summary>
    <Fact>
    Public Sub OpenOfficeExportSavesTheSpreadsheetThroughCalc()
        Dim f As frmUVIS = Main()
        ' Without the uninstall entry HasLibreOffice is false, and the remaining steps would
        ' depend on whether cmdOpenOffice is enabled at all.
        Assert.True(f._Office_Applications.HasLibreOffice)
        Dim o As frmOnline = Stick("2026-01-09", "C1")
        Dim Name As String = Path.Combine(Ordner, "export.ods")
        If File.Exists(Name) Then File.Delete(Name)
        Assert.True(Auf(Function() o.cmdOpenOffice.Enabled))
        Auf(Sub()
                Datei(Name)
                o.cmdOpenOffice.PerformClick()
            End Sub)
        Assert.Contains("C1", File.ReadAllText(Name))
        Schliessen(o)
    End Sub

    ''' <summary>A list loaded in a newly opened editor (no list loaded yet) goes to the main window.</summary>
    <Fact>
    Public Sub SampleListOpensAListAndSetsTheDilutionOfAllSamples()
        Dim f As frmUVIS = Main()
        Directory.CreateDirectory(Ordner)
        Dim Name As String = Path.Combine(Ordner, "liste.xml")
        ' DataSet.Clone copies the tables and columns of Batch_List but no rows, so the saved list
        ' has exactly the two samples added below.
        Dim Liste As DataSet = Auf(Function() f.Batch_List.Clone)
        ' Column 1 holds the sample name and column 2 the dilution, which starts at 0 here so that
        ' the later 4 can only come from cmdAll.
        Liste.Tables(0).Rows.Add(Nothing, "Probe A", 0, "", False, 0, 0, "")
        Liste.Tables(0).Rows.Add(Nothing, "Probe B", 0, "", False, 0, 0, "")
        ' The list is written with the program's own writer in windows-1252 encoding, so the
        ' editor reads a file of the kind it saves itself.
        Auf(Sub() f._Writer.DS_Save_XML(Name, Liste, System.Text.Encoding.GetEncoding("windows-1252")))
        ' Clearing the main window's list makes the editor open with no list loaded, the case
        ' named in the summary.
        Auf(Sub() f.Batch_List.Tables(0).Rows.Clear())
        Auf(Sub() f.mnBatchList.PerformClick())
        Dim b As frmBatchList = Auf(Function() Application.OpenForms.OfType(Of frmBatchList).First)
        Try
            Auf(Sub()
                    Datei(Name)
                    b.cmdÖffnen.PerformClick()
                End Sub)
            ' The loaded list keeps the editor's columns: index and sampler position hidden.
            Assert.Equal({False, False}, Auf(Function() {b.DGV.Columns(0).Visible, b.DGV.Columns(7).Visible}))
            Auf(Sub()
                    ' cmdAll sets the value of txtAll as the dilution of every row, and cmdOK
                    ' closes the editor and hands the list to the main window, which is why the
                    ' editor must be disposed afterwards.
                    b.txtAll.Text = "4"
                    b.cmdAll.PerformClick()
                    b.cmdOK.PerformClick()
                End Sub)
            Assert.True(Auf(Function() b.IsDisposed))
            Dim Zeilen As DataRow() = Auf(Function() f.Batch_List.Tables(0).Rows.Cast(Of DataRow).ToArray)
            Assert.Equal({"Probe A", "Probe B"}, Zeilen.Select(Function(r) r(1).ToString).ToArray)
            ' Both rows must carry dilution 4 in column 2, read as a number.
            Assert.All(Zeilen, Sub(r) Assert.Equal(4.0, CDbl(r(2))))
        Finally
            ' If an assertion failed while the editor was still open, it is closed with
            ' cmdBeenden; the list is cleared in any case so later tests start with an empty list.
            If Not Auf(Function() b.IsDisposed) Then Auf(Sub() b.cmdBeenden.PerformClick())
            Auf(Sub() f.Batch_List.Tables(0).Rows.Clear())
        End Try
    End Sub

    ''' <summary>An original written when a result window closes, the newest of its kind.</summary>
    Private Shared Function Original(ByVal Ort As String) As String
        ' Closing a result window writes an original whose name starts with "online_"; Neuestes
        ' then picks the file written just now.
        Schliessen(Stick("2026-01-10", Ort))
        Return Neuestes("online_")
    End Function

    ''' <summary>The newest original file whose name starts so.</summary>
    Private Shared Function Neuestes(ByVal Praefix As String) As String
        ' Backslashes are turned into slashes so a path written Windows-style can be searched on
        ' Mono. At equal write times a longer name counts as newer and only names of equal length
        ' are compared as text, so a name ending in _10 comes after one ending in _9.
        Return Directory.GetFiles(Main().Original_Save_Path.Replace("\", "/"), Praefix & "*.cdf").OrderBy(Function(d) File.GetLastWriteTime(d)).ThenBy(Function(d) d.Length).ThenBy(Function(d) d).Last
    End Function

    <Fact>
    Public Sub ShowOriginalDisplaysTheRowsOfTheFile()
        Dim f As frmUVIS = Main()
        Dim Ort As String = "Or" & DateTime.Now.ToString("HHmmss")
        Dim Name As String = Original(Ort)
        Auf(Sub()
                Datei(Name)
                f.mn_Oonline.PerformClick()
            End Sub)
        Dim a As frmAnzeige = Auf(Function() Application.OpenForms.OfType(Of frmAnzeige).First)
        ' The original holds the record fields in order: method 101, the name, the place and the
        ' date 2026-01-10 used by Original.
        Assert.StartsWith("101;Nitrat;" & Ort & ";2026-01-10;", Auf(Function() a.txtAnzeige.Text))
        Auf(Sub() a.Close())
    End Sub

    <Fact>
    Public Sub RestoreFromOriginalRebuildsTheTable()
        Dim f As frmUVIS = Main()
        Dim Ort As String = "Re" & DateTime.Now.ToString("HHmmss")
        Dim Name As String = Original(Ort)
        Auf(Sub()
                Datei(Name)
                f.mn_O2online.PerformClick()
            End Sub)
        Dim o As frmOnline = f.Get_Online_Window
        Assert.Equal({Ort}, Spalte(o, 2))
        Assert.Equal("4.2", Spalte(o, 6)(0))
        ' A table rebuilt from an original leaves cmdDelete disabled.
        Assert.False(Auf(Function() o.cmdDelete.Enabled))
        Schliessen(o)
    End Sub

    ''' <summary>The original of the memory as read from the photometer restores its records.</summary>
    <Fact>
    Public Sub RestoreFromTheOriginalOfTheMemoryRebuildsItsRecords()
        Dim f As frmUVIS = Verbunden()
        Auf(Sub() f._Com1.DelMem())
        Tastatur("Mem1", "Mem2")
        Auf(Sub() f.mnOffline.PerformClick())
        ' Reading the memory writes an "offline_" original; it is looked up while that result
        ' window is still open and only then closed.
        Dim Name As String = Neuestes("offline_")
        Schliessen(f.Get_Online_Window)
        Auf(Sub()
                Datei(Name)
                f.mn_O2offline.PerformClick()
            End Sub)
        Dim o As frmOnline = f.Get_Online_Window
        Assert.Equal({"Mem1", "Mem2"}, Spalte(o, 2))
        Assert.Equal({"5", "5"}, Spalte(o, 6))
        Schliessen(o)
    End Sub

    <Fact>
    Public Sub BulkImportStoresTheOriginalsAndQuarantinesCorruptFiles()
        Dim f As frmUVIS = Main()
        Dim Ort As String = "Bu" & DateTime.Now.ToString("HHmmss")
        Dim Name As String = Original(Ort)
        Dim Import As String = Path.Combine(Ordner, "import")
        ' The import folder is rebuilt from nothing, so the imported and quarantaine subfolders
        ' and the database file can only come from this run.
        If Directory.Exists(Import) Then Directory.Delete(Import, True)
        Directory.CreateDirectory(Import)
        File.Copy(Name, Path.Combine(Import, Path.GetFileName(Name)))
        ' Encrypted as originals are, but no netCDF file inside.
        File.WriteAllText(Path.Combine(Import, "corrupt.cdf"), Auf(Function()
                                                                      f._Encryptor.Set_Data = "no original"
                                                                      f._Encryptor.Encrypt()
                                                                      Return f._Encryptor.Get_Data
                                                                  End Function))
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Auf(Sub()
                ' The folder dialog: its path is set on the dialog, then OK.
                Beantworte(Of Form)(Sub(d)
                                        ' The folder dialog form keeps its FolderBrowserDialog in
                                        ' the non-public instance field owner; reflection reaches
                                        ' it so that SelectedPath can be set before OK is clicked.
                                        Dim Feld = d.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        DirectCast(Feld.GetValue(d), FolderBrowserDialog).SelectedPath = Import
                                        d.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                    End Sub, "DialogForm")
                f.mnImportOriginals.PerformClick()
            End Sub)
        Auf(Sub() t.Stop())
        ' A readable original is moved into the imported subfolder and keeps its file name there.
        Assert.True(File.Exists(Path.Combine(Import, "imported", Path.GetFileName(Name))))
        ' The file that decrypts to no netCDF data goes to the quarantaine subfolder instead.
        Assert.True(File.Exists(Path.Combine(Import, "quarantaine", "corrupt.cdf")))
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(Import, "quariria_serv_db.xml"))
        ' The database written in the import folder holds exactly one row, the place of the one
        ' good original, so the corrupt file added nothing.
        Assert.Equal({Ort}, ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(2).ToString).ToArray)
    End Sub

    ''' <summary>No to the question on an existing spreadsheet replaces it, also when the backup of an earlier replace is there.</summary>
    <Fact>
    Public Sub ExcelExportReplacingAFileWithABackupWritesTheRows()
        Dim f As frmUVIS = Main()
        Dim o As frmOnline = Stick("2026-01-12", "B1")
        Dim Name As String = Path.Combine(Ordner, "replace.xls")
        ' Both the spreadsheet and a backup with the .bak suffix already exist before the export.
        File.WriteAllText(Name, "old")
        File.WriteAllText(Name & ".bak", "older")
        Auf(Sub()
                f._Office_Applications.SaveOriginalExcelFormat = True
                Datei(Name)
                ' The message box that asks about the existing spreadsheet is answered with No;
                ' the summary says No replaces the file.
                Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick(), "MessageBoxForm")
                o.cmdExcel.PerformClick()
                f._Office_Applications.SaveOriginalExcelFormat = False
            End Sub)
        Schliessen(o)
        ' The file is read only after the window has closed, and must now hold the B1 record in
        ' place of "old".
        Assert.Contains("B1", File.ReadAllText(Name))
    End Sub

    ''' <summary>No to the question on an existing OpenOffice file writes nothing, so closing asks about the unsaved table.</summary>
    <Fact>
    Public Sub OpenOfficeExportAnsweredNoLeavesTheTableUnsaved()
        Dim f As frmUVIS = Main()
        Dim o As frmOnline = Stick("2026-01-13", "N1")
        Dim Name As String = Path.Combine(Ordner, "keep.ods")
        ' The existing file holds only "old"; answering No to the question about it leaves the
        ' table unsaved.
        File.WriteAllText(Name, "old")
        Auf(Sub()
                f._Office_Applications.SaveOriginalOOFormat = True
                Datei(Name)
                Beantworte(Of Form)(Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick(), "MessageBoxForm")
                o.cmdOpenOffice.PerformClick()
                f._Office_Applications.SaveOriginalOOFormat = False
            End Sub)
        Dim Texte As New List(Of String)
        ' Texte collects what the timer reads from each message: its button texts and its title.
        Dim t As System.Windows.Forms.Timer = Auf(Function() Meldungen(Texte))
        Auf(Sub() o.Close())
        Auf(Sub() t.Stop())
        ' The question "table not saved, close anyway?" (its text is drawn, only buttons and title are read).
        Assert.Equal({"Yes No Note"}, Texte)
    End Sub

End Class
