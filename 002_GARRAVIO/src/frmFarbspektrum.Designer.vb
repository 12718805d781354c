<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFarbspektrum
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFarbspektrum))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.lblKuevette = New System.Windows.Forms.Label
        Me.lstKuevette = New System.Windows.Forms.ComboBox
        Me.cmdXGrid = New System.Windows.Forms.Button
        Me.cmdYGrid = New System.Windows.Forms.Button
        Me.lblObserver = New System.Windows.Forms.Label
        Me.lblSource = New System.Windows.Forms.Label
        Me.rbt10Grad = New System.Windows.Forms.RadioButton
        Me.rbt2Grad = New System.Windows.Forms.RadioButton
        Me.lstLicht = New System.Windows.Forms.ComboBox
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdPrint)
        Me.GroupBox1.Controls.Add(Me.CheckBox10)
        Me.GroupBox1.Controls.Add(Me.CheckBox9)
        Me.GroupBox1.Controls.Add(Me.CheckBox8)
        Me.GroupBox1.Controls.Add(Me.CheckBox7)
        Me.GroupBox1.Controls.Add(Me.CheckBox6)
        Me.GroupBox1.Controls.Add(Me.CheckBox5)
        Me.GroupBox1.Controls.Add(Me.CheckBox4)
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.CheckBox2)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.lblKuevette)
        Me.GroupBox1.Controls.Add(Me.lstKuevette)
        Me.GroupBox1.Controls.Add(Me.cmdXGrid)
        Me.GroupBox1.Controls.Add(Me.cmdYGrid)
        Me.GroupBox1.Controls.Add(Me.lblObserver)
        Me.GroupBox1.Controls.Add(Me.lblSource)
        Me.GroupBox1.Controls.Add(Me.rbt10Grad)
        Me.GroupBox1.Controls.Add(Me.rbt2Grad)
        Me.GroupBox1.Controls.Add(Me.lstLicht)
        Me.GroupBox1.Controls.Add(Me.cmdAbbrechen)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(579, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 530)
        Me.GroupBox1.TabIndex = 1292
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(16, 483)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 2031
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox10.ForeColor = System.Drawing.Color.Black
        Me.CheckBox10.Location = New System.Drawing.Point(16, 410)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(77, 20)
        Me.CheckBox10.TabIndex = 1314
        Me.CheckBox10.Text = "T(l)z(l)I(l)"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox9.ForeColor = System.Drawing.Color.Black
        Me.CheckBox9.Location = New System.Drawing.Point(17, 379)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(77, 20)
        Me.CheckBox9.TabIndex = 1313
        Me.CheckBox9.Text = "T(l)y(l)I(l)"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox8.ForeColor = System.Drawing.Color.Black
        Me.CheckBox8.Location = New System.Drawing.Point(16, 349)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(112, 20)
        Me.CheckBox8.TabIndex = 1312
        Me.CheckBox8.Text = "zeige T(l)x(l)I(l)"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox7.ForeColor = System.Drawing.Color.Black
        Me.CheckBox7.Location = New System.Drawing.Point(16, 318)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(87, 20)
        Me.CheckBox7.TabIndex = 1311
        Me.CheckBox7.Text = "zeige dz(l)"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox6.ForeColor = System.Drawing.Color.Black
        Me.CheckBox6.Location = New System.Drawing.Point(17, 291)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(87, 20)
        Me.CheckBox6.TabIndex = 1310
        Me.CheckBox6.Text = "zeige dy(l)"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox5.ForeColor = System.Drawing.Color.Black
        Me.CheckBox5.Location = New System.Drawing.Point(17, 265)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(87, 20)
        Me.CheckBox5.TabIndex = 1309
        Me.CheckBox5.Text = "zeige dx(l)"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox4.ForeColor = System.Drawing.Color.Black
        Me.CheckBox4.Location = New System.Drawing.Point(17, 239)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(80, 20)
        Me.CheckBox4.TabIndex = 1308
        Me.CheckBox4.Text = "zeige z(l)"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox3.ForeColor = System.Drawing.Color.Black
        Me.CheckBox3.Location = New System.Drawing.Point(17, 213)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(80, 20)
        Me.CheckBox3.TabIndex = 1307
        Me.CheckBox3.Text = "zeige y(l)"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox2.ForeColor = System.Drawing.Color.Black
        Me.CheckBox2.Location = New System.Drawing.Point(17, 187)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(80, 20)
        Me.CheckBox2.TabIndex = 1306
        Me.CheckBox2.Text = "zeige x(l)"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.Color.Black
        Me.CheckBox1.Location = New System.Drawing.Point(17, 161)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(123, 20)
        Me.CheckBox1.TabIndex = 1305
        Me.CheckBox1.Text = "zeige Lichtart I(l)"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'lblKuevette
        '
        Me.lblKuevette.AutoSize = True
        Me.lblKuevette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKuevette.ForeColor = System.Drawing.Color.Black
        Me.lblKuevette.Location = New System.Drawing.Point(14, 89)
        Me.lblKuevette.Name = "lblKuevette"
        Me.lblKuevette.Size = New System.Drawing.Size(58, 16)
        Me.lblKuevette.TabIndex = 1304
        Me.lblKuevette.Text = "Kuevette"
        '
        'lstKuevette
        '
        Me.lstKuevette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstKuevette.FormattingEnabled = True
        Me.lstKuevette.Location = New System.Drawing.Point(88, 86)
        Me.lstKuevette.Name = "lstKuevette"
        Me.lstKuevette.Size = New System.Drawing.Size(61, 24)
        Me.lstKuevette.TabIndex = 1303
        '
        'cmdXGrid
        '
        Me.cmdXGrid.Image = My.Resources.Resources.y_lines2
        Me.cmdXGrid.Location = New System.Drawing.Point(147, 390)
        Me.cmdXGrid.Name = "cmdXGrid"
        Me.cmdXGrid.Size = New System.Drawing.Size(40, 40)
        Me.cmdXGrid.TabIndex = 1302
        Me.cmdXGrid.UseVisualStyleBackColor = True
        '
        'cmdYGrid
        '
        Me.cmdYGrid.Image = My.Resources.Resources.x_lines2
        Me.cmdYGrid.Location = New System.Drawing.Point(147, 338)
        Me.cmdYGrid.Name = "cmdYGrid"
        Me.cmdYGrid.Size = New System.Drawing.Size(40, 40)
        Me.cmdYGrid.TabIndex = 1301
        Me.cmdYGrid.UseVisualStyleBackColor = True
        '
        'lblObserver
        '
        Me.lblObserver.AutoSize = True
        Me.lblObserver.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblObserver.ForeColor = System.Drawing.Color.Black
        Me.lblObserver.Location = New System.Drawing.Point(14, 124)
        Me.lblObserver.Name = "lblObserver"
        Me.lblObserver.Size = New System.Drawing.Size(74, 16)
        Me.lblObserver.TabIndex = 1300
        Me.lblObserver.Text = "Beobachter"
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.ForeColor = System.Drawing.Color.Black
        Me.lblSource.Location = New System.Drawing.Point(14, 59)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(51, 16)
        Me.lblSource.TabIndex = 1299
        Me.lblSource.Text = "Lichtart"
        '
        'rbt10Grad
        '
        Me.rbt10Grad.AutoSize = True
        Me.rbt10Grad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbt10Grad.ForeColor = System.Drawing.Color.Black
        Me.rbt10Grad.Location = New System.Drawing.Point(126, 122)
        Me.rbt10Grad.Name = "rbt10Grad"
        Me.rbt10Grad.Size = New System.Drawing.Size(45, 20)
        Me.rbt10Grad.TabIndex = 1295
        Me.rbt10Grad.Text = "10°"
        Me.rbt10Grad.UseVisualStyleBackColor = True
        '
        'rbt2Grad
        '
        Me.rbt2Grad.AutoSize = True
        Me.rbt2Grad.Checked = True
        Me.rbt2Grad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbt2Grad.ForeColor = System.Drawing.Color.Black
        Me.rbt2Grad.Location = New System.Drawing.Point(88, 122)
        Me.rbt2Grad.Name = "rbt2Grad"
        Me.rbt2Grad.Size = New System.Drawing.Size(38, 20)
        Me.rbt2Grad.TabIndex = 1294
        Me.rbt2Grad.TabStop = True
        Me.rbt2Grad.Text = "2°"
        Me.rbt2Grad.UseVisualStyleBackColor = True
        '
        'lstLicht
        '
        Me.lstLicht.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLicht.FormattingEnabled = True
        Me.lstLicht.Location = New System.Drawing.Point(88, 56)
        Me.lstLicht.Name = "lstLicht"
        Me.lstLicht.Size = New System.Drawing.Size(61, 24)
        Me.lstLicht.TabIndex = 1293
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(147, 483)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1292
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(561, 530)
        Me.GroupBox2.TabIndex = 1293
        Me.GroupBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(10, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(540, 510)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'frmFarbspektrum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(809, 557)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFarbspektrum"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmFarbspektrum"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents rbt10Grad As System.Windows.Forms.RadioButton
    Public WithEvents rbt2Grad As System.Windows.Forms.RadioButton
    Public WithEvents lstLicht As System.Windows.Forms.ComboBox
    Public WithEvents lblObserver As System.Windows.Forms.Label
    Public WithEvents lblSource As System.Windows.Forms.Label
    Public WithEvents cmdXGrid As System.Windows.Forms.Button
    Public WithEvents cmdYGrid As System.Windows.Forms.Button
    Public WithEvents lblKuevette As System.Windows.Forms.Label
    Public WithEvents lstKuevette As System.Windows.Forms.ComboBox
    Public WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
