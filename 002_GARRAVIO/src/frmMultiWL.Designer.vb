<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMultiWL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                CleanUp()
                components.Dispose()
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblMethode = New System.Windows.Forms.Label()
        Me.lstMethoden = New System.Windows.Forms.ComboBox()
        Me.lblWellenlaengen = New System.Windows.Forms.Label()
        Me.lblWL = New System.Windows.Forms.Label()
        Me.lblDezimalen = New System.Windows.Forms.Label()
        Me.txtDezimalen = New System.Windows.Forms.TextBox()
        Me.rbtExt = New System.Windows.Forms.RadioButton()
        Me.rbtSAK = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblProbe = New System.Windows.Forms.Label()
        Me.txtProbe = New System.Windows.Forms.TextBox()
        Me.chkNeu1 = New System.Windows.Forms.CheckBox()
        Me.lblZaehler = New System.Windows.Forms.Label()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMethode)
        Me.GroupBox1.Controls.Add(Me.lstMethoden)
        Me.GroupBox1.Controls.Add(Me.lblWellenlaengen)
        Me.GroupBox1.Controls.Add(Me.lblWL)
        Me.GroupBox1.Controls.Add(Me.lblDezimalen)
        Me.GroupBox1.Controls.Add(Me.txtDezimalen)
        Me.GroupBox1.Controls.Add(Me.rbtExt)
        Me.GroupBox1.Controls.Add(Me.rbtSAK)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 124)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Methode"
        '
        'lblMethode
        '
        Me.lblMethode.AutoSize = True
        Me.lblMethode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMethode.ForeColor = System.Drawing.Color.Black
        Me.lblMethode.Location = New System.Drawing.Point(10, 28)
        Me.lblMethode.Name = "lblMethode"
        Me.lblMethode.Size = New System.Drawing.Size(63, 16)
        Me.lblMethode.TabIndex = 0
        Me.lblMethode.Text = "Methode :"
        '
        'lstMethoden
        '
        Me.lstMethoden.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMethoden.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMethoden.ForeColor = System.Drawing.Color.Black
        Me.lstMethoden.FormattingEnabled = True
        Me.lstMethoden.Location = New System.Drawing.Point(120, 24)
        Me.lstMethoden.Name = "lstMethoden"
        Me.lstMethoden.Size = New System.Drawing.Size(268, 24)
        Me.lstMethoden.TabIndex = 1
        '
        'lblWellenlaengen
        '
        Me.lblWellenlaengen.AutoSize = True
        Me.lblWellenlaengen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWellenlaengen.ForeColor = System.Drawing.Color.Black
        Me.lblWellenlaengen.Location = New System.Drawing.Point(10, 60)
        Me.lblWellenlaengen.Name = "lblWellenlaengen"
        Me.lblWellenlaengen.Size = New System.Drawing.Size(95, 16)
        Me.lblWellenlaengen.TabIndex = 2
        Me.lblWellenlaengen.Text = "Wellenlängen :"
        '
        'lblWL
        '
        Me.lblWL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL.ForeColor = System.Drawing.Color.Black
        Me.lblWL.Location = New System.Drawing.Point(120, 60)
        Me.lblWL.Name = "lblWL"
        Me.lblWL.Size = New System.Drawing.Size(268, 16)
        Me.lblWL.TabIndex = 3
        '
        'lblDezimalen
        '
        Me.lblDezimalen.AutoSize = True
        Me.lblDezimalen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDezimalen.ForeColor = System.Drawing.Color.Black
        Me.lblDezimalen.Location = New System.Drawing.Point(10, 92)
        Me.lblDezimalen.Name = "lblDezimalen"
        Me.lblDezimalen.Size = New System.Drawing.Size(76, 16)
        Me.lblDezimalen.TabIndex = 4
        Me.lblDezimalen.Text = "Dezimalen :"
        '
        'txtDezimalen
        '
        Me.txtDezimalen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDezimalen.ForeColor = System.Drawing.Color.Black
        Me.txtDezimalen.Location = New System.Drawing.Point(120, 88)
        Me.txtDezimalen.Name = "txtDezimalen"
        Me.txtDezimalen.Size = New System.Drawing.Size(50, 22)
        Me.txtDezimalen.TabIndex = 5
        Me.txtDezimalen.Text = "3"
        '
        'rbtExt
        '
        Me.rbtExt.AutoSize = True
        Me.rbtExt.Checked = True
        Me.rbtExt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtExt.ForeColor = System.Drawing.Color.Black
        Me.rbtExt.Location = New System.Drawing.Point(192, 89)
        Me.rbtExt.Name = "rbtExt"
        Me.rbtExt.Size = New System.Drawing.Size(34, 20)
        Me.rbtExt.TabIndex = 6
        Me.rbtExt.TabStop = True
        Me.rbtExt.Text = "E"
        Me.rbtExt.UseVisualStyleBackColor = True
        '
        'rbtSAK
        '
        Me.rbtSAK.AutoSize = True
        Me.rbtSAK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSAK.ForeColor = System.Drawing.Color.Black
        Me.rbtSAK.Location = New System.Drawing.Point(262, 89)
        Me.rbtSAK.Name = "rbtSAK"
        Me.rbtSAK.Size = New System.Drawing.Size(90, 20)
        Me.rbtSAK.TabIndex = 7
        Me.rbtSAK.Text = "SAK [1/m]"
        Me.rbtSAK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblProbe)
        Me.GroupBox2.Controls.Add(Me.txtProbe)
        Me.GroupBox2.Controls.Add(Me.chkNeu1)
        Me.GroupBox2.Controls.Add(Me.lblZaehler)
        Me.GroupBox2.Controls.Add(Me.lblResult)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(12, 138)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 168)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Probe"
        '
        'lblProbe
        '
        Me.lblProbe.AutoSize = True
        Me.lblProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbe.ForeColor = System.Drawing.Color.Black
        Me.lblProbe.Location = New System.Drawing.Point(10, 28)
        Me.lblProbe.Name = "lblProbe"
        Me.lblProbe.Size = New System.Drawing.Size(51, 16)
        Me.lblProbe.TabIndex = 0
        Me.lblProbe.Text = "Probe :"
        '
        'txtProbe
        '
        Me.txtProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProbe.ForeColor = System.Drawing.Color.Black
        Me.txtProbe.Location = New System.Drawing.Point(120, 24)
        Me.txtProbe.Name = "txtProbe"
        Me.txtProbe.Size = New System.Drawing.Size(268, 22)
        Me.txtProbe.TabIndex = 1
        '
        'chkNeu1
        '
        Me.chkNeu1.AutoSize = True
        Me.chkNeu1.Checked = True
        Me.chkNeu1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNeu1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNeu1.ForeColor = System.Drawing.Color.Black
        Me.chkNeu1.Location = New System.Drawing.Point(13, 58)
        Me.chkNeu1.Name = "chkNeu1"
        Me.chkNeu1.Size = New System.Drawing.Size(90, 20)
        Me.chkNeu1.TabIndex = 2
        Me.chkNeu1.Text = "neue Null"
        Me.chkNeu1.UseVisualStyleBackColor = True
        '
        'lblZaehler
        '
        Me.lblZaehler.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZaehler.ForeColor = System.Drawing.Color.Black
        Me.lblZaehler.Location = New System.Drawing.Point(240, 60)
        Me.lblZaehler.Name = "lblZaehler"
        Me.lblZaehler.Size = New System.Drawing.Size(148, 16)
        Me.lblZaehler.TabIndex = 3
        Me.lblZaehler.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblResult
        '
        Me.lblResult.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResult.ForeColor = System.Drawing.Color.Black
        Me.lblResult.Location = New System.Drawing.Point(10, 88)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(378, 72)
        Me.lblResult.TabIndex = 4
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(12, 314)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(44, 44)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(368, 314)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(44, 44)
        Me.cmdAbbrechen.TabIndex = 3
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'frmMultiWL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 370)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultiWL"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmMultiWL"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMethode As System.Windows.Forms.Label
    Friend WithEvents lstMethoden As System.Windows.Forms.ComboBox
    Friend WithEvents lblWellenlaengen As System.Windows.Forms.Label
    Friend WithEvents lblWL As System.Windows.Forms.Label
    Friend WithEvents lblDezimalen As System.Windows.Forms.Label
    Friend WithEvents txtDezimalen As System.Windows.Forms.TextBox
    Friend WithEvents rbtExt As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSAK As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProbe As System.Windows.Forms.Label
    Friend WithEvents txtProbe As System.Windows.Forms.TextBox
    Friend WithEvents chkNeu1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblZaehler As System.Windows.Forms.Label
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
End Class
