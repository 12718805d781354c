<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanLabel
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtBeschriftung = New System.Windows.Forms.TextBox
        Me.rbtWaagerecht = New System.Windows.Forms.RadioButton
        Me.rbtSenkrecht = New System.Windows.Forms.RadioButton
        Me.lstSize = New System.Windows.Forms.ComboBox
        Me.cmdFont = New System.Windows.Forms.Button
        Me.cmdFarbe = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(376, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'txtBeschriftung
        '
        Me.txtBeschriftung.Location = New System.Drawing.Point(12, 36)
        Me.txtBeschriftung.Name = "txtBeschriftung"
        Me.txtBeschriftung.Size = New System.Drawing.Size(376, 22)
        Me.txtBeschriftung.TabIndex = 1
        '
        'rbtWaagerecht
        '
        Me.rbtWaagerecht.AutoSize = True
        Me.rbtWaagerecht.Checked = True
        Me.rbtWaagerecht.Location = New System.Drawing.Point(12, 72)
        Me.rbtWaagerecht.Name = "rbtWaagerecht"
        Me.rbtWaagerecht.Size = New System.Drawing.Size(104, 20)
        Me.rbtWaagerecht.TabIndex = 2
        Me.rbtWaagerecht.TabStop = True
        Me.rbtWaagerecht.Text = "waagerecht"
        Me.rbtWaagerecht.UseVisualStyleBackColor = True
        '
        'rbtSenkrecht
        '
        Me.rbtSenkrecht.AutoSize = True
        Me.rbtSenkrecht.Location = New System.Drawing.Point(12, 98)
        Me.rbtSenkrecht.Name = "rbtSenkrecht"
        Me.rbtSenkrecht.Size = New System.Drawing.Size(104, 20)
        Me.rbtSenkrecht.TabIndex = 3
        Me.rbtSenkrecht.Text = "senkrecht"
        Me.rbtSenkrecht.UseVisualStyleBackColor = True
        '
        'lstSize
        '
        Me.lstSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "14", "16", "18", "20", "24", "28", "36"})
        Me.lstSize.Location = New System.Drawing.Point(308, 72)
        Me.lstSize.Name = "lstSize"
        Me.lstSize.Size = New System.Drawing.Size(80, 24)
        Me.lstSize.TabIndex = 4
        '
        'cmdFont
        '
        Me.cmdFont.Image = My.Resources.Resources.text
        Me.cmdFont.Location = New System.Drawing.Point(12, 136)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(40, 40)
        Me.cmdFont.TabIndex = 5
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'cmdFarbe
        '
        Me.cmdFarbe.Location = New System.Drawing.Point(58, 136)
        Me.cmdFarbe.Name = "cmdFarbe"
        Me.cmdFarbe.Size = New System.Drawing.Size(40, 40)
        Me.cmdFarbe.TabIndex = 6
        '
        'cmdDelete
        '
        Me.cmdDelete.Image = My.Resources.Resources.Muell
        Me.cmdDelete.Location = New System.Drawing.Point(104, 136)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(40, 40)
        Me.cmdDelete.TabIndex = 7
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(302, 136)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 9
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(348, 136)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmScanLabel
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CancelButton = Me.cmdAbbrechen
        Me.ClientSize = New System.Drawing.Size(400, 190)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdFarbe)
        Me.Controls.Add(Me.cmdFont)
        Me.Controls.Add(Me.lstSize)
        Me.Controls.Add(Me.rbtSenkrecht)
        Me.Controls.Add(Me.rbtWaagerecht)
        Me.Controls.Add(Me.txtBeschriftung)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmScanLabel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmScanLabel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBeschriftung As System.Windows.Forms.TextBox
    Friend WithEvents rbtWaagerecht As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSenkrecht As System.Windows.Forms.RadioButton
    Friend WithEvents lstSize As System.Windows.Forms.ComboBox
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents cmdFarbe As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
