Imports System.IO
Public Class DCRedit
    Dim langTBL As New DataTable("Sprache")
    Dim Filename As String = ""
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dgvSprache.DataSource = langTBL
        ' These texts replace the ones set in the designer.
        Me.Text = "Contoso Translation Tool"
        miEdit.Text = "Modify Language File"
        miEditLang.Text = "Edit Language"
        miNewLang.Text = "New Language"
        miDelLang.Text = "Delete Language"
        miNewField.Text = "New Line"
        miNewField.Visible = False
        miFile.Text = "Language File"
        miSFsave.Text = "Save Language File"
        miSFclose.Text = "Close Language File"
        miSFsaveM.Text = "Save Language File as"
        miLoad.Text = "Open Language File"
        miTerminate.Text = "Terminate Program"
    End Sub
    Private Sub VorlageLadenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miLoad.Click
        Dim res As DialogResult = OpenFile.ShowDialog
        If File.Exists(OpenFile.FileName) And (Not res = DialogResult.Cancel) Then
            dgvSprache.DataSource = Nothing 'detach the datastore
            langTBL = New DataTable("Sprache") 'drop rows and columns of a previously opened file
            langTBL.ReadXml(OpenFile.FileName)
            Filename = OpenFile.FileName
            dgvSprache.DataSource = langTBL 'attach the datastore to refresh the screen
            Dim n As Integer
            For n = 0 To dgvSprache.Columns.Count - 1
                ' Every column starts read-only after a load; editing is unlocked only through
                ' miEditLang.
                dgvSprache.Columns(n).ReadOnly = True
            Next
            miEdit.Enabled = True
            miSFclose.Enabled = True
            miSFsave.Enabled = True
            miSFsaveM.Enabled = True
        End If
    End Sub
    Private Sub SprachfileSpeichernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSFsave.Click
        ' Filename is set by a load and by a Save As, so this writes to the file last opened or saved as.
        langTBL.WriteXml(Filename, XmlWriteMode.WriteSchema)
    End Sub
    Private Sub miNewLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miNewLang.Click
        Dim LName As String = InputBox("Language Name ?", "Create New Language")
        ' Cancel (an empty name) or a name that already exists adds nothing.
        If LName = "" Or langTBL.Columns.Contains(LName) Then Exit Sub
        langTBL.Columns.Add(New DataColumn(LName))
        dgvSprache.DataSource = Nothing : dgvSprache.DataSource = langTBL 'reattach, so the grid shows the new column
        dgvSprache.Refresh()
    End Sub
    Private Sub miDelLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDelLang.Click
        ' Uses the column of the first selected cell; with no cell selected nothing is deleted.
        If dgvSprache.SelectedCells.Count = 0 Then Exit Sub
        Dim LName As String = langTBL.Columns(dgvSprache.SelectedCells(0).ColumnIndex).ColumnName
        langTBL.Columns.Remove(LName)
        dgvSprache.DataSource = Nothing : dgvSprache.DataSource = langTBL 'reattach, so the grid drops the column
        dgvSprache.Refresh()
    End Sub
    Private Sub miSFsaveM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSFsaveM.Click
        Dim res As DialogResult = SaveFile.ShowDialog
        If Not res = DialogResult.Cancel Then
            langTBL.WriteXml(SaveFile.FileName, XmlWriteMode.WriteSchema)
            Filename = SaveFile.FileName
        End If
    End Sub
    Private Sub miSFclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSFclose.Click
        ' The columns stay in the table until the next load.
        dgvSprache.DataSource = Nothing
        langTBL.Clear()
        miEdit.Enabled = False
        miSFsave.Enabled = False
        miSFsaveM.Enabled = False
        miSFclose.Enabled = False
    End Sub
    Private Sub miNewField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miNewField.Click
        dgvSprache.AllowUserToAddRows = True
    End Sub
    Private Sub miEditLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEditLang.Click
        Dim n As Integer
        ' Starts at index 2, so the first two columns stay read-only and only the language columns
        ' after them become editable.
        For n = 2 To dgvSprache.Columns.Count - 1
            dgvSprache.Columns(n).ReadOnly = False
        Next
    End Sub
    Private Sub miTerminate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTerminate.Click
        Me.Dispose()
    End Sub
End Class
