' Forwards edits in the delta text boxes txtDelta2_4 to txtDelta2_8 to one shared check, which
' passes a box to MyParent.SetControlWindow only when it is red and holds non-blank text.
Imports Microsoft.office.interop.excel
Partial Friend Class frmNanocheck
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each of the five handlers passes its own box to Text_Changed, so they all follow one rule.
    ''' </summary>
    Private Sub txtDelta2_4_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles txtDelta2_4.TextChanged

        Text_Changed(txtDelta2_4)

    End Sub

    Private Sub txtDelta2_5_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles txtDelta2_5.TextChanged

        Text_Changed(txtDelta2_5)

    End Sub

    Private Sub txtDelta2_6_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles txtDelta2_6.TextChanged

        Text_Changed(txtDelta2_6)

    End Sub

    Private Sub txtDelta2_7_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles txtDelta2_7.TextChanged

        Text_Changed(txtDelta2_7)

    End Sub

    Private Sub txtDelta2_8_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles txtDelta2_8.TextChanged

        Text_Changed(txtDelta2_8)

    End Sub

    Private Sub Text_Changed(ByRef C As Windows.Forms.TextBox)
        Try
            ' Text made only of spaces, such as "  ", trims to length 0, so it is not passed on.
            If C.BackColor = Color.Red And C.Text.Trim.Length > 0 Then
                MyParent.SetControlWindow(C)
            End If
        Catch ex As Exception
            ' The exception is logged with the box name and not rethrown, so the text change
            ' itself still completes.
            WriteError("Sub lstLots_SelectedIndexChanged, TextBox = " & C.Name, ex)
        End Try
    End Sub

End Class
