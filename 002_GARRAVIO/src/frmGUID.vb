''' <summary>
''' Shows the parent's GUID table in a read-only grid, and lets the user find the row whose GUID
''' matches the text typed into txtGUID. SetMyParent must be assigned before the form loads, because
''' loading, the texts, the grid setup and the error reporting all read from the parent. On load, if
''' the parent has no GUID table yet, the form asks the parent to create and open one. It then binds
''' DataGrid2 to that table and fixes the column widths and translated headers. The OK button scans
''' the grid rows and selects the first match, and it plays the error sound when the input is empty
''' or nothing matches.
''' </summary>
Friend Class frmGUID
    ''' <summary>
    ''' Owning form that supplies the language texts, the GUID table, logging and error output. It
    ''' is Nothing until SetMyParent is assigned.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Public Sub New()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parameterless overload that calls Dispose(True) and then suppresses finalization. Any
    ''' exception raised during disposal is ignored.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing
            Application.UseWaitCursor = False
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    Private Sub frmGUID_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The size is set in code. On systems where Runs_On_Vista is False the height grows by
            ' 12, so 885x410 becomes 885x422.
            Width = 885
            Height = 410
            'Manipulate the heigth of form
            If MyParent.Runs_On_Vista = False Then
                Height = Height + 12 'Windows XP
            End If

            'Set the language dependent control.text here.
            Call Set_Text()

            'Prepare data grid 2
            Call PrepareDatagrid2()

            ' Copying the final Size into both limits locks the form against resizing. This must
            ' follow the height adjustment so that the adjusted size is the one locked.
            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmGUID_Load", ex)
        End Try
    End Sub

    Friend Sub Set_Text()
        Text = MyParent._lang.GetLangVal("frmGUID", "Me.Text")
    End Sub
    Private Sub PrepareDatagrid2()
        Try
            ' With no table present, the parent is asked to log a message, create the GUID file
            ' and open it. The binding below relies on dt_GUID being set after these calls.
            If MyParent.dt_GUID Is Nothing Then
                Dim strMsg As String = " --- no GUID database detected, create new database"
                MyParent._Writer.Save_Message = strMsg
                Call MyParent._Log_Writer.WriteLog(strMsg, 0, 1065)
                'Create the GUID database
                Call MyParent.MakeGUIDFile()
                'Open the database
                Call MyParent.OpenGUIDDB()
            End If
            '---------------------------------------------------------------------------------------------------
            'There exists a GUID database.
            'Datagrid 2 is assigned to gridview control 2
            DataGrid2.DataSource = MyParent.dt_GUID

            DataGrid2.AllowUserToAddRows = False
            DataGrid2.AllowUserToDeleteRows = False
            DataGrid2.ReadOnly = True
            DataGrid2.MultiSelect = False
            DataGrid2.AllowUserToOrderColumns = False
            DataGrid2.AllowUserToResizeColumns = False

            ' Columns are addressed by index 0 to 6, so the table must have at least seven columns
            ' in this order. Index 6 holds the GUID that cmdOK_Click compares against.
            DataGrid2.Columns(0).Width = 60 'Zähler
            DataGrid2.Columns(1).Width = 100 'Probe
            DataGrid2.Columns(2).Width = 100 'Amtl. Kenner
            DataGrid2.Columns(3).Width = 80 'Datum
            DataGrid2.Columns(4).Width = 70 'Zeit
            DataGrid2.Columns(5).Width = 100 'Anwender
            DataGrid2.Columns(6).Width = 280 'GUID

            ' Only the first column is given automatic sorting here.
            DataGrid2.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic

            DataGrid2.Columns(0).HeaderText = MyParent._lang.GetLangVal("Photometer", "Zähler") 'Zähler
            DataGrid2.Columns(1).HeaderText = MyParent._lang.GetLangVal("General", "Probe") 'Probe
            DataGrid2.Columns(2).HeaderText = MyParent._lang.GetLangVal("frmMethodCenter", "Column2") 'Name
            DataGrid2.Columns(3).HeaderText = MyParent._lang.GetLangVal("General", "Datum") 'Datum
            DataGrid2.Columns(4).HeaderText = MyParent._lang.GetLangVal("Photometer", "Zeit") 'Zeit
            DataGrid2.Columns(5).HeaderText = MyParent._lang.GetLangVal("General", "Anwender") 'Anwender
            DataGrid2.Columns(6).HeaderText = "GUID"

            DataGrid2.Refresh()
        Catch ex As Exception
            WriteError("Sub PrepareDatagrid2", ex)
        End Try
    End Sub
    Private Sub cmdAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Call Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Empty input beeps and returns without changing the current selection.
            If txtGUID.Text = String.Empty Then
                Call System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Dim r As DataRow = Nothing
            Dim Found As Boolean = False
            '------------------------------------------------------------------
            'GUID database exists, len(MyParent.dt_GUID) > 0
            For i As Integer = 0 To DataGrid2.Rows.Count - 1
                r = CType(DataGrid2.Rows(i).DataBoundItem, DataRowView).Row
                If (txtGUID.Text = r.Item(6).ToString) = True Then
                    DataGrid2.Rows(i).Selected = True
                    Found = True
                    Exit For
                End If
            Next
            '-------------------------------------------------------------------
            'GUID was not found
            If Found = False Then
                Call System.Media.SystemSounds.Hand.Play()
            End If

        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prefixes the form name and the caller to the exception text and passes the result to the
    ''' parent. Failures in here are ignored, so reporting an error never throws back into the
    ''' caller's Catch block.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim strError As String = "Form " & Me.Name & ", " & _
            Caller & vbNewLine & e.ToString

            Call MyParent.WriteErrorM(strError, e)

        Catch ex As Exception
        End Try
    End Sub
End Class
