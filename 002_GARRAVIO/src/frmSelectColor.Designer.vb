<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectColor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbtAlle = New System.Windows.Forms.RadioButton
        Me.rbtRot = New System.Windows.Forms.RadioButton
        Me.rbtBraun = New System.Windows.Forms.RadioButton
        Me.rbtBraungelb = New System.Windows.Forms.RadioButton
        Me.rbtGelb = New System.Windows.Forms.RadioButton
        Me.rbtGelbgruen = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtAlle)
        Me.GroupBox1.Controls.Add(Me.rbtRot)
        Me.GroupBox1.Controls.Add(Me.rbtBraun)
        Me.GroupBox1.Controls.Add(Me.rbtBraungelb)
        Me.GroupBox1.Controls.Add(Me.rbtGelb)
        Me.GroupBox1.Controls.Add(Me.rbtGelbgruen)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(300, 200)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'rbtAlle
        '
        Me.rbtAlle.AutoSize = True
        Me.rbtAlle.Location = New System.Drawing.Point(16, 24)
        Me.rbtAlle.Name = "rbtAlle"
        Me.rbtAlle.Size = New System.Drawing.Size(104, 20)
        Me.rbtAlle.TabIndex = 0
        Me.rbtAlle.TabStop = True
        Me.rbtAlle.Text = "rbtAlle"
        Me.rbtAlle.UseVisualStyleBackColor = True
        '
        'rbtRot
        '
        Me.rbtRot.AutoSize = True
        Me.rbtRot.Location = New System.Drawing.Point(16, 52)
        Me.rbtRot.Name = "rbtRot"
        Me.rbtRot.Size = New System.Drawing.Size(104, 20)
        Me.rbtRot.TabIndex = 1
        Me.rbtRot.Text = "rbtRot"
        Me.rbtRot.UseVisualStyleBackColor = True
        '
        'rbtBraun
        '
        Me.rbtBraun.AutoSize = True
        Me.rbtBraun.Location = New System.Drawing.Point(16, 80)
        Me.rbtBraun.Name = "rbtBraun"
        Me.rbtBraun.Size = New System.Drawing.Size(104, 20)
        Me.rbtBraun.TabIndex = 2
        Me.rbtBraun.Text = "rbtBraun"
        Me.rbtBraun.UseVisualStyleBackColor = True
        '
        'rbtBraungelb
        '
        Me.rbtBraungelb.AutoSize = True
        Me.rbtBraungelb.Location = New System.Drawing.Point(16, 108)
        Me.rbtBraungelb.Name = "rbtBraungelb"
        Me.rbtBraungelb.Size = New System.Drawing.Size(104, 20)
        Me.rbtBraungelb.TabIndex = 3
        Me.rbtBraungelb.Text = "rbtBraungelb"
        Me.rbtBraungelb.UseVisualStyleBackColor = True
        '
        'rbtGelb
        '
        Me.rbtGelb.AutoSize = True
        Me.rbtGelb.Location = New System.Drawing.Point(16, 136)
        Me.rbtGelb.Name = "rbtGelb"
        Me.rbtGelb.Size = New System.Drawing.Size(104, 20)
        Me.rbtGelb.TabIndex = 4
        Me.rbtGelb.Text = "rbtGelb"
        Me.rbtGelb.UseVisualStyleBackColor = True
        '
        'rbtGelbgruen
        '
        Me.rbtGelbgruen.AutoSize = True
        Me.rbtGelbgruen.Location = New System.Drawing.Point(16, 164)
        Me.rbtGelbgruen.Name = "rbtGelbgruen"
        Me.rbtGelbgruen.Size = New System.Drawing.Size(104, 20)
        Me.rbtGelbgruen.TabIndex = 5
        Me.rbtGelbgruen.Text = "rbtGelbgruen"
        Me.rbtGelbgruen.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(326, 126)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(326, 172)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 2
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'frmSelectColor
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CancelButton = Me.cmdAbbrechen
        Me.ClientSize = New System.Drawing.Size(380, 226)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectColor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmSelectColor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtAlle As System.Windows.Forms.RadioButton
    Friend WithEvents rbtRot As System.Windows.Forms.RadioButton
    Friend WithEvents rbtBraun As System.Windows.Forms.RadioButton
    Friend WithEvents rbtBraungelb As System.Windows.Forms.RadioButton
    Friend WithEvents rbtGelb As System.Windows.Forms.RadioButton
    Friend WithEvents rbtGelbgruen As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
End Class
