' Shows a message with one button and lets the form that opened it learn of key presses through
' that form's Enter_Pressed flag. The parent frmUVIS must be assigned through SetMyParent before
' the form loads, because Load reads Runs_On_Vista from it and every error report goes through it.
' Caller names at most one owner of two kinds. IsLocked blocks closing, and the button ends the
' parent's running work and hides the form rather than closing it.
Option Strict Off
Option Explicit On
Friend Class frmMNMessage

#Region " Declarations "

    Private MyParent As frmUVIS = Nothing
    Private BesitzerfrmBier As frmBier = Nothing
    Private BesitzerfrmMultiWL As frmMultiWL = Nothing
    Private Gesperrt As Boolean = False

#End Region

#Region " Properties "

    Friend Property SetMyParent As frmUVIS
        Get
            SetMyParent = MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    'Eigenschaft Caller
    Friend WriteOnly Property Caller() As Object
        Set(ByVal Value As Object)
            Try

                If Value Is Nothing Then
                    BesitzerfrmBier = Nothing
                    BesitzerfrmMultiWL = Nothing
                    Exit Property
                End If

                ' The owner is chosen by the form's Name, so only one owner is held at a time. A
                ' form with any other name leaves both fields as they were, and a value that is
                ' not a Form fails the cast and is logged.
                With CType(Value, System.Windows.Forms.Form)
                    If .Name = "frmBier" Then BesitzerfrmBier = CType(Value, frmBier) : BesitzerfrmMultiWL = Nothing
                    If .Name = "frmMultiWL" Then BesitzerfrmBier = Nothing : BesitzerfrmMultiWL = CType(Value, frmMultiWL)
                End With

            Catch ex As Exception
                WriteError("Property Caller", ex)
            End Try
        End Set
    End Property

    Friend Property IsLocked() As Boolean
        Get
            IsLocked = Gesperrt
        End Get
        Set(ByVal Value As Boolean)
            Gesperrt = Value 'Übernimmt aufrufendes Formular
        End Set
    End Property

#End Region

#Region " Methods "

    Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing
            BesitzerfrmBier = Nothing
            BesitzerfrmMultiWL = Nothing
            ' Assigning Nothing to a Boolean sets it to False.
            Gesperrt = Nothing
        Catch ex As Exception
        End Try
    End Sub

    'Erkennt Schließversuche des Formulars
    Private Sub frmMNMessage_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            'Wird aufgerufen, wenn Formular = Gesperrt
            If Not Me.IsDisposed Then
                ' While locked, every close attempt is cancelled with a warning sound, so the
                ' caller must clear IsLocked before calling Close.
                If Gesperrt Then
                    Media.SystemSounds.Exclamation.Play() : e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteError("Sub frmMNMessage_FormClosing", ex)
        End Try
    End Sub

#End Region

#Region " Error handling "

    'Default Konstruktor
    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Standardisierte Fehlerausgabe
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        ' Exceptions raised here are swallowed, so if MyParent is not set, the error is lost
        ' without notice.
        Try
            'Error speichern
            MyParent.WriteErrorM("Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString, e)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Load "

    Private Sub frmMNMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 610
        Me.Height = 155
        ' On systems other than Vista, the height grows from 155 to 167.
        If Not MyParent.Runs_On_Vista Then Me.Height += 12
    End Sub

#End Region

#Region " Buttons "

    'Button Beenden wurde geklickt
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Setting Abbrechen signals the parent's running work to stop, and clearing IsBusy and
            ' the wait cursor returns the UI to idle.
            MyParent._Software.Abbrechen = True
            System.Windows.Forms.Application.UseWaitCursor = False
            MyParent._Software.IsBusy = False
            ' Hiding raises no FormClosing, so the lock does not stop it, and the form stays
            ' available for reuse.
            Me.Hide()
        Catch ex As Exception
            WriteError("Sub Button1_Click", ex)
        End Try
    End Sub

#End Region

#Region " KeyDown "

    Private Sub txtLabel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLabel.KeyDown
        Try
            ' Any key, not only Enter, sets the flag. A frmBier owner takes precedence.
            If BesitzerfrmBier IsNot Nothing Then
                BesitzerfrmBier.Enter_Pressed = True
                Exit Sub
            End If
            If BesitzerfrmMultiWL IsNot Nothing Then
                BesitzerfrmMultiWL.Enter_Pressed = True
                Exit Sub
            End If
        Catch ex As Exception
            WriteError("Sub txtLabel_KeyDown", ex)
        End Try
    End Sub

    Private Sub frmMNMessage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If BesitzerfrmBier IsNot Nothing Then BesitzerfrmBier.Enter_Pressed = True : Exit Sub
            If BesitzerfrmMultiWL IsNot Nothing Then BesitzerfrmMultiWL.Enter_Pressed = True : Exit Sub
            ' The keystroke is suppressed only when no owner is set; otherwise it passes through
            ' to the form.
            e.SuppressKeyPress = True
        Catch ex As Exception
            WriteError("frmMNMessage_KeyDown", ex)
        End Try
    End Sub

#End Region

End Class
