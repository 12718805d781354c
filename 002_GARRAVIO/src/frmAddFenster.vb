''' <summary>
''' Walks the user through the parent's additional LIMS fields one at a time. Load shows the first
''' field name. Each OK click or Enter stores the trimmed text at the current index, advances
''' Position and shows the next name. When Position reaches AdditionalFieldsCount, the form returns
''' DialogResult.OK and closes, and FormClosing blocks any earlier close. SetMyParent must be
''' assigned before the form loads, since loading, closing and error logging all read the parent.
''' </summary>
Friend Class frmAddFenster

    Private Position As Integer = 0
    Private MyParent As frmUVIS = Nothing

    Private Sub frmAddFenster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Closing is refused until every field has been entered; with 3 fields, Position must
            ' have reached 3.
            If Not Me.IsDisposed AndAlso Position <> MyParent._LIMS.AdditionalFieldsCount Then e.Cancel = True
        Catch ex As Exception
            WriteError("Sub frmAddFenster_FormClosing", ex)
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            ' ==> Memberobjekte freigeben
            Position = 0
            MyParent = Nothing
        Catch
        End Try
    End Sub

    Overloads Sub Dispose()
        Try
            ' Run other Dispose methods.
            Dispose(True)
            ' Take yourself off the Finalization queue 
            ' to prevent finalization code for this object
            ' from executing a second time.
            GC.SuppressFinalize(Me)
        Catch
        End Try
    End Sub

    Friend Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Private Sub frmAddFenster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' ==> Fenstergrösse in Abhängigkeit vom OS justieren ######################
            With Me
                .Width = 520
                .Height = 335
                ' Non-Vista systems get 12 extra pixels of height; pinning both minimum and
                ' maximum to the resulting size keeps the window from being resized.
                If Not MyParent.Runs_On_Vista Then .Height += 12
                .MinimumSize = .Size
                .MaximumSize = .Size
                .Text = "Lumetra UV/VIS - LIMS Datenfelder"
            End With
            '=========================================================================
            With Me

                .Label1.Text = MyParent._LIMS.AdditionalFieldName(0)

            End With
        Catch ex As Exception
            WriteError("Sub frmAddFenster_Load", ex)
        End Try
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        ' The form name and caller prefix the full exception text before the parent logs it.
        Dim ErrString As String = Name & ", " & Caller & vbNewLine & e.ToString()
        MyParent.WriteErrorM(ErrString, e)
    End Sub

    Private Sub txtField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtField.KeyPress
        ' Enter takes the same path as clicking OK, so the user can fill every field from the
        ' keyboard.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.KeyChar = ""
            ChangeField()
        End If
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ChangeField()
    End Sub

    Private Sub ChangeField()
        Try
            ' The value is stored before Position advances, so it always lands at the index whose
            ' name the label is showing.
            MyParent._LIMS.AdditionalFieldValue(Position) = Me.txtField.Text.Trim
            Position += 1
            ' With 2 fields, the second entry makes Position 2, which sets OK and closes;
            ' FormClosing then lets the close through because Position equals the count.
            If Position >= MyParent._LIMS.AdditionalFieldsCount Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                Label1.Text = MyParent._LIMS.AdditionalFieldName(Position)
                Me.txtField.Clear()
                Me.txtField.Focus()
            End If
        Catch ex As Exception
            WriteError("Sub ChangeField", ex)
        End Try
    End Sub
End Class
