<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSimpleKinetik
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            CleanUp()
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtProbe = New System.Windows.Forms.TextBox
        Me.lblProbe = New System.Windows.Forms.Label
        Me.lstKontrollminuten = New System.Windows.Forms.ComboBox
        Me.lstKontrolle = New System.Windows.Forms.ComboBox
        Me.lblMinuten = New System.Windows.Forms.Label
        Me.lblNach = New System.Windows.Forms.Label
        Me.lblKontrollmessung = New System.Windows.Forms.Label
        Me.lstKuevette = New System.Windows.Forms.ComboBox
        Me.lblKuevette = New System.Windows.Forms.Label
        Me.lblZeit = New System.Windows.Forms.Label
        Me.lblInterval = New System.Windows.Forms.Label
        Me.lblWellenlaenge = New System.Windows.Forms.Label
        Me.lstZeit = New System.Windows.Forms.ComboBox
        Me.lstInterval = New System.Windows.Forms.ComboBox
        Me.lstWellenlaenge = New System.Windows.Forms.ComboBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtProbe)
        Me.GroupBox1.Controls.Add(Me.lblProbe)
        Me.GroupBox1.Controls.Add(Me.lstKontrollminuten)
        Me.GroupBox1.Controls.Add(Me.lstKontrolle)
        Me.GroupBox1.Controls.Add(Me.lblMinuten)
        Me.GroupBox1.Controls.Add(Me.lblNach)
        Me.GroupBox1.Controls.Add(Me.lblKontrollmessung)
        Me.GroupBox1.Controls.Add(Me.lstKuevette)
        Me.GroupBox1.Controls.Add(Me.lblKuevette)
        Me.GroupBox1.Controls.Add(Me.lblZeit)
        Me.GroupBox1.Controls.Add(Me.lblInterval)
        Me.GroupBox1.Controls.Add(Me.lblWellenlaenge)
        Me.GroupBox1.Controls.Add(Me.lstZeit)
        Me.GroupBox1.Controls.Add(Me.lstInterval)
        Me.GroupBox1.Controls.Add(Me.lstWellenlaenge)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(483, 308)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(465, 167)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 19)
        Me.Label2.TabIndex = 603
        Me.Label2.Text = "*"
        '
        'txtProbe
        '
        Me.txtProbe.Location = New System.Drawing.Point(295, 164)
        Me.txtProbe.Name = "txtProbe"
        Me.txtProbe.Size = New System.Drawing.Size(164, 22)
        Me.txtProbe.TabIndex = 602
        '
        'lblProbe
        '
        Me.lblProbe.AutoSize = True
        Me.lblProbe.Location = New System.Drawing.Point(23, 164)
        Me.lblProbe.Name = "lblProbe"
        Me.lblProbe.Size = New System.Drawing.Size(42, 16)
        Me.lblProbe.TabIndex = 601
        Me.lblProbe.Text = "Probe"
        '
        'lstKontrollminuten
        '
        Me.lstKontrollminuten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstKontrollminuten.FormattingEnabled = True
        Me.lstKontrollminuten.Location = New System.Drawing.Point(294, 273)
        Me.lstKontrollminuten.Name = "lstKontrollminuten"
        Me.lstKontrollminuten.Size = New System.Drawing.Size(66, 24)
        Me.lstKontrollminuten.TabIndex = 600
        '
        'lstKontrolle
        '
        Me.lstKontrolle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstKontrolle.FormattingEnabled = True
        Me.lstKontrolle.Location = New System.Drawing.Point(294, 237)
        Me.lstKontrolle.Name = "lstKontrolle"
        Me.lstKontrolle.Size = New System.Drawing.Size(164, 24)
        Me.lstKontrolle.TabIndex = 500
        '
        'lblMinuten
        '
        Me.lblMinuten.AutoSize = True
        Me.lblMinuten.Location = New System.Drawing.Point(413, 276)
        Me.lblMinuten.Name = "lblMinuten"
        Me.lblMinuten.Size = New System.Drawing.Size(54, 16)
        Me.lblMinuten.TabIndex = 403
        Me.lblMinuten.Text = "Minuten"
        '
        'lblNach
        '
        Me.lblNach.AutoSize = True
        Me.lblNach.Location = New System.Drawing.Point(23, 276)
        Me.lblNach.Name = "lblNach"
        Me.lblNach.Size = New System.Drawing.Size(36, 16)
        Me.lblNach.TabIndex = 402
        Me.lblNach.Text = "nach"
        '
        'lblKontrollmessung
        '
        Me.lblKontrollmessung.AutoSize = True
        Me.lblKontrollmessung.Location = New System.Drawing.Point(23, 240)
        Me.lblKontrollmessung.Name = "lblKontrollmessung"
        Me.lblKontrollmessung.Size = New System.Drawing.Size(105, 16)
        Me.lblKontrollmessung.TabIndex = 401
        Me.lblKontrollmessung.Text = "Kontrollmessung"
        '
        'lstKuevette
        '
        Me.lstKuevette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstKuevette.FormattingEnabled = True
        Me.lstKuevette.Location = New System.Drawing.Point(295, 74)
        Me.lstKuevette.Name = "lstKuevette"
        Me.lstKuevette.Size = New System.Drawing.Size(164, 24)
        Me.lstKuevette.TabIndex = 200
        '
        'lblKuevette
        '
        Me.lblKuevette.AutoSize = True
        Me.lblKuevette.Location = New System.Drawing.Point(23, 77)
        Me.lblKuevette.Name = "lblKuevette"
        Me.lblKuevette.Size = New System.Drawing.Size(51, 16)
        Me.lblKuevette.TabIndex = 17
        Me.lblKuevette.Text = "Küvette"
        '
        'lblZeit
        '
        Me.lblZeit.AutoSize = True
        Me.lblZeit.Location = New System.Drawing.Point(23, 201)
        Me.lblZeit.Name = "lblZeit"
        Me.lblZeit.Size = New System.Drawing.Size(42, 16)
        Me.lblZeit.TabIndex = 16
        Me.lblZeit.Text = "Dauer"
        '
        'lblInterval
        '
        Me.lblInterval.AutoSize = True
        Me.lblInterval.Location = New System.Drawing.Point(23, 127)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(80, 16)
        Me.lblInterval.TabIndex = 15
        Me.lblInterval.Text = "Messinterval"
        '
        'lblWellenlaenge
        '
        Me.lblWellenlaenge.AutoSize = True
        Me.lblWellenlaenge.Location = New System.Drawing.Point(23, 27)
        Me.lblWellenlaenge.Name = "lblWellenlaenge"
        Me.lblWellenlaenge.Size = New System.Drawing.Size(79, 16)
        Me.lblWellenlaenge.TabIndex = 14
        Me.lblWellenlaenge.Text = "Wellenlänge"
        '
        'lstZeit
        '
        Me.lstZeit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstZeit.FormattingEnabled = True
        Me.lstZeit.Location = New System.Drawing.Point(295, 198)
        Me.lstZeit.Name = "lstZeit"
        Me.lstZeit.Size = New System.Drawing.Size(164, 24)
        Me.lstZeit.TabIndex = 400
        '
        'lstInterval
        '
        Me.lstInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstInterval.FormattingEnabled = True
        Me.lstInterval.Location = New System.Drawing.Point(295, 124)
        Me.lstInterval.Name = "lstInterval"
        Me.lstInterval.Size = New System.Drawing.Size(164, 24)
        Me.lstInterval.TabIndex = 300
        '
        'lstWellenlaenge
        '
        Me.lstWellenlaenge.FormattingEnabled = True
        Me.lstWellenlaenge.Location = New System.Drawing.Point(293, 24)
        Me.lstWellenlaenge.Name = "lstWellenlaenge"
        Me.lstWellenlaenge.Size = New System.Drawing.Size(165, 24)
        Me.lstWellenlaenge.TabIndex = 100
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.MNSYMBOL
        Me.PictureBox1.Location = New System.Drawing.Point(504, 27)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(104, 56)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(537, 115)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1010
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(537, 189)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 1000
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmSimpleKinetik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(620, 333)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSimpleKinetik"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmSimpleKinetik"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents lstWellenlaenge As System.Windows.Forms.ComboBox
    Public WithEvents lblZeit As System.Windows.Forms.Label
    Public WithEvents lblInterval As System.Windows.Forms.Label
    Public WithEvents lblWellenlaenge As System.Windows.Forms.Label
    Public WithEvents lstZeit As System.Windows.Forms.ComboBox
    Public WithEvents lstInterval As System.Windows.Forms.ComboBox
    Public WithEvents lstKuevette As System.Windows.Forms.ComboBox
    Public WithEvents lblKuevette As System.Windows.Forms.Label
    Public WithEvents lstKontrollminuten As System.Windows.Forms.ComboBox
    Public WithEvents lstKontrolle As System.Windows.Forms.ComboBox
    Public WithEvents lblMinuten As System.Windows.Forms.Label
    Public WithEvents lblNach As System.Windows.Forms.Label
    Public WithEvents lblKontrollmessung As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtProbe As System.Windows.Forms.TextBox
    Public WithEvents lblProbe As System.Windows.Forms.Label
End Class
