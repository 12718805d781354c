''' <summary>
''' Shows a modal text-entry dialog and returns what was typed. Show hands off to ShowBox, which
''' builds a frmTopInputBox and passes on the parent form set through SetMyParent. It then fills in
''' the prompt, caption and default text, and returns the trimmed text once the dialog closes. Any
''' exception is reported through the parent's WriteErrorM and yields an empty string, so
''' SetMyParent should be assigned before Show for failures to be logged.
''' </summary>
Friend Class clsTopMostInputBox
	Implements IDisposable
#Region "Private Declarations"
	Protected disposed As Boolean = False

  Private MyParent  As frmUVIS = Nothing
#End Region
#Region "Properties"
  Friend ReadOnly Property IsDisposed() As Boolean
    Get
      Return disposed
    End Get
  End Property
#End Region
#Region "Public Methods"
  ''' <summary>
  ''' Only sets the disposed flag, and sets it to True whatever the value of disposing.
  ''' </summary>
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    Try
      If Not Me.disposed Then
        If disposing Then
          Me.disposed = True
        End If
      End If

      Me.disposed = True

    Catch ex As Exception
      WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
    End Try
  End Sub
	Friend Overloads Sub Dispose() Implements IDisposable.Dispose
		Try
      Dispose(True)
      GC.SuppressFinalize( Me )

    Catch ex As Exception
      WriteError("Overloads Sub Dispose", ex)
    End Try
  End Sub
#End Region
#Region "Private Methods"
  ''' <summary>
  ''' Any exception in here, including one from a null MyParent, is swallowed, so logging never
  ''' raises from inside another catch block.
  ''' </summary>
  Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
    Try
      Dim tstr As String = "Class clsTopMostInputBox, " & Caller & ChrW(13) & ChrW(10) & _
                           e.ToString

      MyParent.WriteErrorM(tstr, e)
    Catch ex As Exception

    End Try
  End Sub
#End Region

	Friend Sub New()
		MyBase.New()
		Me.disposed = False
	End Sub
	Friend Property SetMyParent() As frmUVIS
		Get
			Return MyParent
		End Get
    Set(ByVal value As frmUVIS)
      MyParent = value
    End Set
  End Property

  Friend Function Show(ByVal Message As String, _
                       ByVal Title As String, _
                       ByVal DefaultValue As String) As String

    Return ShowBox(Message, Title, DefaultValue)
  End Function
  Private Function ShowBox(ByVal Message As String, _
                           ByVal Title As String, _
                           ByVal DefaultValue As String) As String
    Try
      ' The Using block disposes the form even though Return leaves the block; the text is read
      ' before that disposal happens.
      Using T_InputBox As New frmTopInputBox
        T_InputBox.SetMyParent = MyParent

        T_InputBox.Label1.Text = Message
        T_InputBox.Text = Title
        T_InputBox.TextBox1.Text = DefaultValue
        ' ShowDialog blocks until the form closes, and its DialogResult is not checked, so
        ' whatever TextBox1 holds at close is returned, e.g. the untouched default.
        T_InputBox.ShowDialog()

        Return T_InputBox.TextBox1.Text.Trim
      End Using
    Catch ex As Exception
      WriteError("Function ShowBox, Message = " & Message & _
                 ", Title = " & Title, ex)
    End Try
    Return String.Empty
  End Function
End Class
