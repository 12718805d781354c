''' <summary>
''' A text-entry dialog that refuses to close until its text box holds text. FormClosing cancels
''' every close until the execute button sets IsSend, and then it reports DialogResult OK. The owner
''' must be assigned through SetMyParent before the form loads, because Load reads Runs_On_Vista
''' from it and WriteError sends errors through it.
''' </summary>
Friend Class frmTopInputBox
    ' ##############################################################################################################
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Close gate: only the execute button sets it, and CleanUp resets it.
    ''' </summary>
    Private IsSend As Boolean = False
    ' ##############################################################################################################
    Private Sub frmTopInputBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' ##############################################################################################################
        Try
            ' Cancels every close, including the title-bar button, while no text has been sent, so
            ' the dialog cannot be dismissed empty.
            If IsSend = False Then
                e.Cancel = True
            Else
                ' Forcing OK here means a permitted close always reports OK to the caller.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            WriteError("Sub frmTopInputBox_FormClosing", ex)
        End Try
        ' ##############################################################################################################
    End Sub
    ''' <summary>
    ''' Runs Dispose(True) and suppresses finalization; any exception from either call is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        ' ##############################################################################################################
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
        ' ##############################################################################################################
    End Sub
    ''' <summary>
    ''' Drops the owner reference and reopens the close gate, so a later close would be cancelled
    ''' again.
    ''' </summary>
    Private Sub CleanUp()
        ' ##############################################################################################################
        Try
            MyParent = Nothing
            IsSend = False
        Catch ex As Exception
        End Try
        ' ##############################################################################################################
    End Sub
    ''' <summary>
    ''' Prefixes the error with the form name and caller and passes it to the owner's logger. Errors
    ''' here, including an unset owner, are swallowed, so logging itself never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        ' ##############################################################################################################
        Dim tmpFehler As String
        ' ##############################################################################################################
        Try
            tmpFehler = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(tmpFehler, e)
        Catch ex As Exception
        End Try
        ' ##############################################################################################################
    End Sub
    Friend Sub New()
        ' ##############################################################################################################
        ' ##############################################################################################################
        Try

            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
        ' ##############################################################################################################
    End Sub
    ''' <summary>
    ''' Must be set before Show, since Load dereferences the owner.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    Private Sub frmTopInputBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' ##########################################################################################################
        Me.Width = 650
        Me.Height = 170
        If MyParent.Runs_On_Vista = False Then
            Me.Height += 12
        End If
        ' ##############################################################################################################
        Me.Text = "QUARIRIA® UV/VIS - Top Input Box"
        ' ##############################################################################################################
    End Sub
    Private Sub cmdAusführen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAusführen.Click
        ' ##############################################################################################################
        Try
            ' Empty text only beeps and keeps the dialog open. Any other text, even a single
            ' space, is accepted. IsSend is set before Close so that FormClosing lets the close
            ' through.
            If TextBox1.Text <> String.Empty Then
                IsSend = True
                Me.Close()
            Else
                Beep()
            End If
        Catch ex As Exception
            WriteError("Sub cmdAusführen_Click", ex)
        End Try
        ' ##############################################################################################################
    End Sub
End Class
