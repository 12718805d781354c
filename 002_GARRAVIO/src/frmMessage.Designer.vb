<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessage
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                CleanUp()
                If components IsNot Nothing Then components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkAnzeige = New System.Windows.Forms.CheckBox
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.cmdYes = New System.Windows.Forms.Button
        Me.cmdNo = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkAnzeige
        '
        Me.chkAnzeige.AutoSize = True
        Me.chkAnzeige.Location = New System.Drawing.Point(12, 97)
        Me.chkAnzeige.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAnzeige.Name = "chkAnzeige"
        Me.chkAnzeige.Size = New System.Drawing.Size(102, 20)
        Me.chkAnzeige.TabIndex = 0
        Me.chkAnzeige.Text = "chkAnzeigen"
        Me.chkAnzeige.UseVisualStyleBackColor = True
        '
        'txtMessage
        '
        Me.txtMessage.Enabled = False
        Me.txtMessage.Location = New System.Drawing.Point(12, 13)
        Me.txtMessage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(531, 72)
        Me.txtMessage.TabIndex = 1
        '
        'cmdYes
        '
        Me.cmdYes.Location = New System.Drawing.Point(336, 93)
        Me.cmdYes.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Size = New System.Drawing.Size(97, 27)
        Me.cmdYes.TabIndex = 2
        Me.cmdYes.Text = "Ja"
        Me.cmdYes.UseVisualStyleBackColor = True
        '
        'cmdNo
        '
        Me.cmdNo.Location = New System.Drawing.Point(446, 93)
        Me.cmdNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(97, 27)
        Me.cmdNo.TabIndex = 3
        Me.cmdNo.Text = "Nein"
        Me.cmdNo.UseVisualStyleBackColor = True
        '
        'frmMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 127)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.chkAnzeige)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMessage"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmMessage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAnzeige As System.Windows.Forms.CheckBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents cmdYes As System.Windows.Forms.Button
    Friend WithEvents cmdNo As System.Windows.Forms.Button

End Class
