' Each job of the language-file editor through its main window DCRedit and its menu items,
' on a small language file (table "Sprache": form, control, one column per language).
Public Class DCReditTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh random folder under the temp path. xUnit builds a new instance of this class for
    ''' every test, so each test gets its own folder and language file, and Dispose deletes them.
    ''' </summary>
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Datei As String = Path.Combine(Ordner, "lang.xml")
    ''' <summary>
    ''' The editor is created with the test instance, before the constructor body runs. The
    ''' constructor then shows it, so its menus and grid are live when a test starts.
    ''' </summary>
    Private ReadOnly f As New AlvaDor.DCRedit

    Public Sub New()
        Directory.CreateDirectory(Ordner)
        ' Every test starts from this file: one language column "English" next to "Deutsch", with
        ' the two rows mnFile and mnExit.
        Schreiben(Datei, "English", "File", "Exit")
        f.Show()
    End Sub

    Private Sub Schreiben(ByVal name As String, ByVal sprache As String, ByVal textDatei As String, ByVal textBeenden As String)
        Dim ds As New DataSet("Sprachen")
        Dim t As DataTable = ds.Tables.Add("Sprache")
        ' The column order fixes the indexes the tests use: 0 Form, 1 Control, 2 Deutsch, 3 the
        ' given language.
        For Each n As String In {"Form", "Control", "Deutsch", sprache}
            t.Columns.Add(n)
        Next
        t.Rows.Add("frmUVIS", "mnFile", "Datei", textDatei)
        t.Rows.Add("frmUVIS", "mnExit", "Beenden", textBeenden)
        ' The schema is written with the data, so the table name and column types come back when
        ' the editor or Gespeichert reads the file.
        ds.WriteXml(name, XmlWriteMode.WriteSchema)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is disposed first, then the folder is deleted recursively. That also removes
        ' files the tests wrote there, such as fr.xml or neu.xml.
        f.Dispose()
        Directory.Delete(Ordner, True)
    End Sub

    ' A control or dialog of the window by its designer name.
    Private Function Teil(ByVal name As String) As Object
        ' Reads a non-public instance property by name, since VB exposes the designer's WithEvents
        ' fields as properties. A wrong name makes GetProperty return Nothing and GetValue fail.
        ' The result is Object, so callers use it late bound.
        Return GetType(AlvaDor.DCRedit).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f, Nothing)
    End Function

    Private ReadOnly Property Grid As DataGridView
        Get
            Return Teil("dgvSprache")
        End Get
    End Property

    ' Answers the modal dialog that the next click opens: types text into its text box, presses its accept button.
    Private Sub Antworten(Optional ByVal text As String = Nothing)
        ' A Windows Forms timer ticks on the UI thread, also while a modal dialog runs its message
        ' loop. It must therefore start before the click that opens the dialog, because that click
        ' does not return until the dialog closes.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               ' Any open form other than the editor counts as the dialog. Ticks
                               ' that come before it appears return without stopping the timer.
                               Dim d As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o IsNot f)
                               If d Is Nothing Then Return
                               t.Stop()
                               ' Only the first text box of the dialog gets the text.
                               If text IsNot Nothing Then d.Controls.OfType(Of TextBox).First.Text = text
                               d.AcceptButton.PerformClick()
                           End Sub
        t.Start()
    End Sub

    Private Sub Laden(Optional ByVal name As String = Nothing)
        ' Presets the open dialog's file name. Without an argument the shared test file is opened.
        Teil("OpenFile").FileName = If(name, Datei)
        Antworten()
        Teil("miLoad").PerformClick()
    End Sub

    Private Function Spalten() As String()
        ' Uses the bound column names (DataPropertyName), not the header texts, so the checks hold
        ' whatever the headers show.
        Return Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.DataPropertyName).ToArray
    End Function

    Private Function Gespeichert(ByVal name As String) As DataTable
        Dim ds As New DataSet
        ' Reads the file back into a new DataSet, independent of the form's own table.
        ds.ReadXml(name)
        Return ds.Tables("Sprache")
    End Function

    <Fact>
    Public Sub OpenShowsTheFileReadOnly()
        Laden()
        Assert.Equal({"Form", "Control", "Deutsch", "English"}, Spalten)
        ' Row 1 is mnExit, and cell 2 holds its Deutsch text.
        Assert.Equal("Beenden", Grid.Rows(1).Cells(2).Value)
        Assert.True(Grid.Columns.Cast(Of DataGridViewColumn).All(Function(c) c.ReadOnly))
        Assert.True(Teil("miEdit").Enabled AndAlso Teil("miSFsave").Enabled)
    End Sub

    <Fact>
    Public Sub OpeningAnotherFileShowsOnlyItsColumns()
        Dim zweite As String = Path.Combine(Ordner, "fr.xml")
        Schreiben(zweite, "Francais", "Fichier", "Quitter")
        Laden()
        Laden(zweite)
        ' The English column of the first file must be gone, not kept next to Francais.
        Assert.Equal({"Form", "Control", "Deutsch", "Francais"}, Spalten)
        Assert.Equal("Quitter", Grid.Rows(1).Cells(3).Value)
    End Sub

    <Fact>
    Public Sub EditLanguageUnlocksTheLanguageColumnsOnly()
        Laden()
        Teil("miEditLang").PerformClick()
        ' Only Deutsch and the language column open for editing; Form and Control stay locked.
        Assert.Equal({True, True, False, False}, Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.ReadOnly).ToArray)
    End Sub

    <Fact>
    Public Sub NewLanguageAddsAColumn()
        Laden()
        Antworten("Francais")
        Teil("miNewLang").PerformClick()
        Assert.Equal({"Form", "Control", "Deutsch", "English", "Francais"}, Spalten)
    End Sub

    <Fact>
    Public Sub NewLanguageWithAnExistingNameAddsNothing()
        Laden()
        Antworten("English")
        Teil("miNewLang").PerformClick()
        Assert.Equal({"Form", "Control", "Deutsch", "English"}, Spalten)
    End Sub

    <Fact>
    Public Sub DeleteLanguageRemovesTheColumnOfTheSelectedCell()
        Laden()
        ' The current cell sits in column 2, so Deutsch is the column that must be removed.
        Grid.CurrentCell = Grid.Rows(0).Cells(2)
        Teil("miDelLang").PerformClick()
        Assert.Equal({"Form", "Control", "English"}, Spalten)
    End Sub

    <Fact>
    Public Sub DeleteLanguageWithNoCellSelectedDeletesNothing()
        Laden()
        Grid.ClearSelection()
        Teil("miDelLang").PerformClick()
        Assert.Equal({"Form", "Control", "Deutsch", "English"}, Spalten)
    End Sub

    <Fact>
    Public Sub NewLineLetsTheUserAddRows()
        Laden()
        Teil("miNewField").PerformClick()
        Assert.True(Grid.AllowUserToAddRows)
    End Sub

    <Fact>
    Public Sub SaveWritesTheEditedTableToTheOpenedFile()
        Laden()
        Teil("miEditLang").PerformClick()
        Grid.Rows(0).Cells(3).Value = "Files"
        ' EndEdit pushes the cell value into the bound table before the save reads it.
        Grid.EndEdit()
        Teil("miSFsave").PerformClick()
        Assert.Equal("Files", Gespeichert(Datei).Rows(0)("English"))
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheTableToTheChosenFile()
        Laden()
        Dim neu As String = Path.Combine(Ordner, "neu.xml")
        Teil("SaveFile").FileName = neu
        Antworten()
        Teil("miSFsaveM").PerformClick()
        Assert.Equal("Exit", Gespeichert(neu).Rows(1)("English"))
    End Sub

    <Fact>
    Public Sub SaveAfterSaveAsWritesToTheChosenFile()
        Laden()
        Dim neu As String = Path.Combine(Ordner, "neu.xml")
        Teil("SaveFile").FileName = neu
        Antworten()
        Teil("miSFsaveM").PerformClick()
        Teil("miEditLang").PerformClick()
        Grid.Rows(0).Cells(3).Value = "Files"
        Grid.EndEdit()
        Teil("miSFsave").PerformClick()
        Assert.Equal("Files", Gespeichert(neu).Rows(0)("English"))
        ' After Save As, Save writes to the new file, and the first file still holds "File".
        Assert.Equal("File", Gespeichert(Datei).Rows(0)("English"))
    End Sub

    <Fact>
    Public Sub CloseEmptiesTheWindowAndLocksTheMenus()
        Laden()
        Teil("miSFclose").PerformClick()
        Assert.Equal(0, Grid.Rows.Count)
        Assert.False(Teil("miEdit").Enabled OrElse Teil("miSFsave").Enabled)
    End Sub

    <Fact>
    Public Sub TerminateClosesTheWindow()
        Teil("miTerminate").PerformClick()
        Assert.True(f.IsDisposed)
    End Sub
End Class
