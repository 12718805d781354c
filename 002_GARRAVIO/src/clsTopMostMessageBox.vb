' Shows a standard message box that stays above other windows by giving it a tiny topmost owner
' form. Each Show overload fills the arguments it lacks from fields set in the constructor (OK
' button, asterisk icon, first default button, empty title) and passes everything to ShowBox.
' ShowBox creates the owner, shows the box modally and disposes the owner when the box closes.
' Errors are logged through the parent form and yield DialogResult.None.
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Drawing

Friend Class clsTopMostMessageBox
    Implements IDisposable

    '-----------------------------------Init Vars-------------------------------------------------
    Private disposed As Boolean = False
    Private MyParent As frmUVIS = Nothing
    Private dButtons As MessageBoxButtons = MessageBoxButtons.OK
    ''' <summary>
    ''' Default title; it is never assigned after construction, so overloads without a Title show an
    ''' empty caption.
    ''' </summary>
    Private dTitle As String = String.Empty
    Private dIcon As MessageBoxIcon = MessageBoxIcon.None
    Private MyDefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
    '-----------------------------------------------------------------------------------------------

    '-----------------------------------Properties------------------------------------------------
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
    '---------------------------------------------------------------------------------------------

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Resets the defaults, with the icon set to None rather than the constructor's Asterisk;
        ' the disposed flag is set on every call.
        Try
            If Not Me.disposed Then
                If disposing Then
                    '-----------------------------------------------
                    dButtons = MessageBoxButtons.OK
                    dIcon = MessageBoxIcon.None
                    MyDefaultButton = MessageBoxDefaultButton.Button1
                    '-----------------------------------------------                        
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub
    Friend Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Logging needs SetMyParent to have been assigned; without a parent the Catch discards the
    ''' message.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim Z As String = "Class clsTopMostMessageBox, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(Z, e)
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub New()
        dButtons = MessageBoxButtons.OK
        dIcon = MessageBoxIcon.Asterisk
        MyDefaultButton = MessageBoxDefaultButton.Button1
    End Sub
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Friend Function Show(ByVal Message As String) _
        As System.Windows.Forms.DialogResult
        Return ShowBox(Message, dTitle, dButtons, dIcon, MyDefaultButton)
    End Function
    Friend Function Show(ByVal Message As String, ByVal Title As String) _
        As System.Windows.Forms.DialogResult
        Return ShowBox(Message, Title, dButtons, dIcon, MyDefaultButton)
    End Function
    Friend Function Show(ByVal Message As String, ByVal Title As String, ByVal Buttons As System.Windows.Forms.MessageBoxButtons) _
        As System.Windows.Forms.DialogResult
        Return ShowBox(Message, Title, Buttons, dIcon, MyDefaultButton)
    End Function
    Friend Function Show(ByVal Message As String, _
                         ByVal Title As String, _
                         ByVal Buttons As System.Windows.Forms.MessageBoxButtons, _
                         ByVal Icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
        Return ShowBox(Message, Title, Buttons, Icon, MyDefaultButton)
    End Function
    Friend Function Show(ByVal Message As String, _
                         ByVal Title As String, _
                         ByVal Buttons As System.Windows.Forms.MessageBoxButtons, _
                         ByVal Icon As System.Windows.Forms.MessageBoxIcon, _
                         ByVal defaultButton As MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
        Return ShowBox(Message, Title, Buttons, Icon, defaultButton)
    End Function
    ''' <summary>
    ''' The Using block disposes the owner form once MessageBox.Show returns, including on the
    ''' Return inside it.
    ''' </summary>
    Private Function ShowBox(ByVal Message As String, _
                             ByVal Title As String, _
                             ByVal Buttons As System.Windows.Forms.MessageBoxButtons, _
                             ByVal Icon As System.Windows.Forms.MessageBoxIcon, _
                             ByVal defaultButton As MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
        ShowBox = DialogResult.None
        Try
            Using form1 As New Form
                ' A 1x1 form, placed at a point taken from the virtual screen bounds plus 10
                ' pixels, serves only as the owner.
                form1.Size = New Size(1, 1)
                form1.StartPosition = FormStartPosition.Manual
                Dim objBounds As Rectangle = SystemInformation.VirtualScreen
                form1.Location = New Point(objBounds.Bottom + 10, objBounds.Right + 10)
                form1.Show()
                form1.Focus()
                form1.BringToFront()
                ' Setting TopMost after Show puts the owner above other windows, and the message
                ' box it owns then opens above them too.
                form1.TopMost = True 'to make sure the message box also stays on top of it 
                Return MessageBox.Show(form1, Message, Title, Buttons, Icon, defaultButton)
            End Using
        Catch ex As Exception
            ' On failure the function keeps its initial value, DialogResult.None.
            WriteError("Function ShowBox, Message = " & Message & ", Title = " & Title & "", ex)
        End Try
    End Function
End Class
