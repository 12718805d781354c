' Hands Method to ElternFormular as either an edit save or a new save, chosen by IsEdit, then
' reads ElternFormular.Success to report the outcome. On success, a line naming the user, the
' method and the photometer serial number goes to the writer's Save_Message. Otherwise a localized
' error box is shown. The form then disposes itself, and any exception is passed to WriteError
' instead.
Partial Friend Class frmCreateMethod
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Class specific functions"

    Private Sub SaveToPhotometer()
        Dim Message As String
        Try
            If IsEdit Then
                ElternFormular.Edit_Save_Right = Method
            Else
                ElternFormular.New_Save_Right = Method
            End If
            Message = String.Empty
            '-------- user info
            If ElternFormular.Success Then
                Message = "   - user " & MyParent._MN_User.User_Name & " saved " & Method.MethodName & " in photometer " & MyParent._Geraet.Seriennummer
                MyParent._Writer.Save_Message = Message
            Else
                Message = MyParent._lang.GetLangVal("frmCreateMethod", "NotSaved")
                MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Me.Dispose()
        Catch ex As Exception
            WriteError("Sub SaveToPhotometer", ex)
        End Try
    End Sub

#End Region

End Class
