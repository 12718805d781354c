''' <summary>
''' Modal choice of the Ph. Eur. 2.2.2 reference colour series for the Ph. Eur. colour scale of
''' frmFarbe. The choice goes to MyParent._Color_Settings.PhEurColor: 1 searches all series, 2 to 6
''' only R, B, BY, Y or GY (the order of clsColor.Calculate_PhEur). OK returns DialogResult.OK,
''' cancel or closing the window returns DialogResult.Cancel and leaves the setting as it is.
''' </summary>
Friend Class frmSelectColor

    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' MyParent must be set before the form loads, because Load and OK both use it.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Private Sub frmSelectColor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = MyParent._lang.GetLangVal("frmSelectColor", "Me.Text")
            GroupBox1.Text = MyParent._lang.GetLangVal("frmSelectColor", "GroupBox1")
            rbtAlle.Text = MyParent._lang.GetLangVal("frmSelectColor", "alle")
            rbtRot.Text = MyParent._lang.GetLangVal("frmSelectColor", "rot") & " (R)"
            rbtBraun.Text = MyParent._lang.GetLangVal("frmSelectColor", "braun") & " (B)"
            rbtBraungelb.Text = MyParent._lang.GetLangVal("frmSelectColor", "braungelb") & " (BY)"
            rbtGelb.Text = MyParent._lang.GetLangVal("frmSelectColor", "gelb") & " (Y)"
            rbtGelbgruen.Text = MyParent._lang.GetLangVal("frmSelectColor", "gelbgruen") & " (GY)"

            rbtAlle.Checked = True

        Catch ex As Exception
            WriteError("Sub frmSelectColor_Load", ex)
        End Try
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim MyErrorText As String

        Try
            MyErrorText = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString

            MyParent.WriteErrorM(MyErrorText, e)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If rbtRot.Checked Then
                MyParent._Color_Settings.PhEurColor = 2
            ElseIf rbtBraun.Checked Then
                MyParent._Color_Settings.PhEurColor = 3
            ElseIf rbtBraungelb.Checked Then
                MyParent._Color_Settings.PhEurColor = 4
            ElseIf rbtGelb.Checked Then
                MyParent._Color_Settings.PhEurColor = 5
            ElseIf rbtGelbgruen.Checked Then
                MyParent._Color_Settings.PhEurColor = 6
            Else
                MyParent._Color_Settings.PhEurColor = 1
            End If

            ' Setting DialogResult closes the modal window and hands the result to ShowDialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing

        Catch ex As Exception

        End Try

    End Sub

End Class
