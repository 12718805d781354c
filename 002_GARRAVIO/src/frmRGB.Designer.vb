<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGB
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGB))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstRGB = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lstDicke = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdSayboltStandard = New System.Windows.Forms.Button()
        Me.txtBeta = New System.Windows.Forms.TextBox()
        Me.txtAlpha = New System.Windows.Forms.TextBox()
        Me.txtTheta = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbtBrixD = New System.Windows.Forms.RadioButton()
        Me.rbtBrixC = New System.Windows.Forms.RadioButton()
        Me.cmdBeenden = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkAllIndices = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkFlowCellMode = New System.Windows.Forms.CheckBox()
        Me.chkMeta = New System.Windows.Forms.CheckBox()
        Me.lstFarbmodus = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(579, 319)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 3000
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstRGB)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(301, 63)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'lstRGB
        '
        Me.lstRGB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstRGB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRGB.ForeColor = System.Drawing.Color.Black
        Me.lstRGB.FormattingEnabled = True
        Me.lstRGB.Location = New System.Drawing.Point(21, 23)
        Me.lstRGB.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstRGB.Name = "lstRGB"
        Me.lstRGB.Size = New System.Drawing.Size(262, 24)
        Me.lstRGB.TabIndex = 1000
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lstDicke)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(12, 78)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(301, 86)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'lstDicke
        '
        Me.lstDicke.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDicke.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDicke.ForeColor = System.Drawing.Color.Black
        Me.lstDicke.FormattingEnabled = True
        Me.lstDicke.Location = New System.Drawing.Point(19, 23)
        Me.lstDicke.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDicke.Name = "lstDicke"
        Me.lstDicke.Size = New System.Drawing.Size(262, 24)
        Me.lstDicke.TabIndex = 1010
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(320, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(301, 63)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.ForeColor = System.Drawing.Color.Black
        Me.RadioButton2.Location = New System.Drawing.Point(152, 24)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(79, 20)
        Me.RadioButton2.TabIndex = 1030
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "von Kries"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.ForeColor = System.Drawing.Color.Black
        Me.RadioButton1.Location = New System.Drawing.Point(21, 24)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(74, 20)
        Me.RadioButton1.TabIndex = 1020
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Bradford"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.cmdSayboltStandard)
        Me.GroupBox5.Controls.Add(Me.txtBeta)
        Me.GroupBox5.Controls.Add(Me.txtAlpha)
        Me.GroupBox5.Controls.Add(Me.txtTheta)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(321, 78)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(301, 86)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Saybolt"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(100, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(19, 20)
        Me.Label6.TabIndex = 1073
        Me.Label6.Text = "*"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(100, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 20)
        Me.Label5.TabIndex = 1072
        Me.Label5.Text = "*"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(254, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(19, 20)
        Me.Label4.TabIndex = 1071
        Me.Label4.Text = "*"
        '
        'cmdSayboltStandard
        '
        Me.cmdSayboltStandard.Location = New System.Drawing.Point(192, 52)
        Me.cmdSayboltStandard.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdSayboltStandard.Name = "cmdSayboltStandard"
        Me.cmdSayboltStandard.Size = New System.Drawing.Size(25, 25)
        Me.cmdSayboltStandard.TabIndex = 1070
        Me.cmdSayboltStandard.Text = "!"
        Me.cmdSayboltStandard.UseVisualStyleBackColor = True
        '
        'txtBeta
        '
        Me.txtBeta.Location = New System.Drawing.Point(36, 52)
        Me.txtBeta.Name = "txtBeta"
        Me.txtBeta.Size = New System.Drawing.Size(62, 22)
        Me.txtBeta.TabIndex = 1060
        '
        'txtAlpha
        '
        Me.txtAlpha.Location = New System.Drawing.Point(36, 25)
        Me.txtAlpha.Name = "txtAlpha"
        Me.txtAlpha.Size = New System.Drawing.Size(62, 22)
        Me.txtAlpha.TabIndex = 1040
        '
        'txtTheta
        '
        Me.txtTheta.Location = New System.Drawing.Point(192, 25)
        Me.txtTheta.Name = "txtTheta"
        Me.txtTheta.Size = New System.Drawing.Size(62, 22)
        Me.txtTheta.TabIndex = 1050
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(160, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Q"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(11, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "b"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(11, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "a"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbtBrixD)
        Me.GroupBox6.Controls.Add(Me.rbtBrixC)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox6.Location = New System.Drawing.Point(12, 169)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(301, 53)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "GroupBox6"
        '
        'rbtBrixD
        '
        Me.rbtBrixD.AutoSize = True
        Me.rbtBrixD.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtBrixD.ForeColor = System.Drawing.Color.Black
        Me.rbtBrixD.Location = New System.Drawing.Point(163, 20)
        Me.rbtBrixD.Name = "rbtBrixD"
        Me.rbtBrixD.Size = New System.Drawing.Size(101, 20)
        Me.rbtBrixD.TabIndex = 1090
        Me.rbtBrixD.TabStop = True
        Me.rbtBrixD.Text = "Brix; Density"
        Me.rbtBrixD.UseVisualStyleBackColor = True
        '
        'rbtBrixC
        '
        Me.rbtBrixC.AutoSize = True
        Me.rbtBrixC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtBrixC.ForeColor = System.Drawing.Color.Black
        Me.rbtBrixC.Location = New System.Drawing.Point(19, 20)
        Me.rbtBrixC.Name = "rbtBrixC"
        Me.rbtBrixC.Size = New System.Drawing.Size(70, 20)
        Me.rbtBrixC.TabIndex = 1080
        Me.rbtBrixC.TabStop = True
        Me.rbtBrixC.Text = "c [g/ml]"
        Me.rbtBrixC.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
        Me.cmdBeenden.Location = New System.Drawing.Point(519, 319)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 4201
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.chkAllIndices)
        Me.GroupBox8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox8.Location = New System.Drawing.Point(321, 169)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(301, 53)
        Me.GroupBox8.TabIndex = 4203
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "GroupBox8"
        '
        'chkAllIndices
        '
        Me.chkAllIndices.AutoSize = True
        Me.chkAllIndices.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllIndices.ForeColor = System.Drawing.Color.Black
        Me.chkAllIndices.Location = New System.Drawing.Point(25, 24)
        Me.chkAllIndices.Name = "chkAllIndices"
        Me.chkAllIndices.Size = New System.Drawing.Size(94, 20)
        Me.chkAllIndices.TabIndex = 0
        Me.chkAllIndices.Text = "CheckBox1"
        Me.chkAllIndices.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkFlowCellMode)
        Me.GroupBox4.Controls.Add(Me.chkMeta)
        Me.GroupBox4.Controls.Add(Me.lstFarbmodus)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(13, 228)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(610, 85)
        Me.GroupBox4.TabIndex = 4204
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Farbmodus"
        '
        'chkFlowCellMode
        '
        Me.chkFlowCellMode.AutoSize = True
        Me.chkFlowCellMode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFlowCellMode.ForeColor = System.Drawing.Color.Black
        Me.chkFlowCellMode.Location = New System.Drawing.Point(276, 53)
        Me.chkFlowCellMode.Name = "chkFlowCellMode"
        Me.chkFlowCellMode.Size = New System.Drawing.Size(116, 20)
        Me.chkFlowCellMode.TabIndex = 1013
        Me.chkFlowCellMode.Text = "Flow Cell Mode"
        Me.chkFlowCellMode.UseVisualStyleBackColor = True
        '
        'chkMeta
        '
        Me.chkMeta.AutoSize = True
        Me.chkMeta.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMeta.ForeColor = System.Drawing.Color.Black
        Me.chkMeta.Location = New System.Drawing.Point(20, 53)
        Me.chkMeta.Name = "chkMeta"
        Me.chkMeta.Size = New System.Drawing.Size(159, 20)
        Me.chkMeta.TabIndex = 1012
        Me.chkMeta.Text = "Show Metameric Index"
        Me.chkMeta.UseVisualStyleBackColor = True
        '
        'lstFarbmodus
        '
        Me.lstFarbmodus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFarbmodus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFarbmodus.ForeColor = System.Drawing.Color.Black
        Me.lstFarbmodus.FormattingEnabled = True
        Me.lstFarbmodus.Location = New System.Drawing.Point(13, 22)
        Me.lstFarbmodus.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstFarbmodus.Name = "lstFarbmodus"
        Me.lstFarbmodus.Size = New System.Drawing.Size(262, 24)
        Me.lstFarbmodus.TabIndex = 1011
        '
        'frmRGB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(635, 368)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRGB"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Farbe-Grundeinstellungen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents lstRGB As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lstDicke As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Public WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents txtBeta As System.Windows.Forms.TextBox
    Public WithEvents txtAlpha As System.Windows.Forms.TextBox
    Public WithEvents txtTheta As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents rbtBrixD As System.Windows.Forms.RadioButton
    Public WithEvents rbtBrixC As System.Windows.Forms.RadioButton
    Public WithEvents cmdSayboltStandard As System.Windows.Forms.Button
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Public WithEvents chkAllIndices As System.Windows.Forms.CheckBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents lstFarbmodus As System.Windows.Forms.ComboBox
    Public WithEvents chkMeta As System.Windows.Forms.CheckBox
    Public WithEvents chkFlowCellMode As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
