<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFarbstandard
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
		Me.rbt10Grad = New System.Windows.Forms.RadioButton
		Me.rbt2Grad = New System.Windows.Forms.RadioButton
		Me.lstQuelle = New System.Windows.Forms.ComboBox
		Me.lstKüvette = New System.Windows.Forms.ComboBox
		Me.lstIntegration = New System.Windows.Forms.ComboBox
		Me.lstDE = New System.Windows.Forms.ComboBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label31 = New System.Windows.Forms.Label
		Me.Label30 = New System.Windows.Forms.Label
		Me.Label29 = New System.Windows.Forms.Label
		Me.Label28 = New System.Windows.Forms.Label
		Me.Label27 = New System.Windows.Forms.Label
		Me.Label26 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.txtName = New System.Windows.Forms.TextBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.txtDE = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.txtdB = New System.Windows.Forms.TextBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.txtdA = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.txtdL = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.txtB = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtA = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtL = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdAbbrechen = New System.Windows.Forms.Button
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.txtZA = New System.Windows.Forms.TextBox
		Me.Label21 = New System.Windows.Forms.Label
		Me.txtYA = New System.Windows.Forms.TextBox
		Me.Label22 = New System.Windows.Forms.Label
		Me.txtXA = New System.Windows.Forms.TextBox
		Me.Label23 = New System.Windows.Forms.Label
		Me.txtZObs = New System.Windows.Forms.TextBox
		Me.Label20 = New System.Windows.Forms.Label
		Me.txtYObs = New System.Windows.Forms.TextBox
		Me.Label19 = New System.Windows.Forms.Label
		Me.txtXObs = New System.Windows.Forms.TextBox
		Me.Label18 = New System.Windows.Forms.Label
		Me.txtb99 = New System.Windows.Forms.TextBox
		Me.Label17 = New System.Windows.Forms.Label
		Me.txta99 = New System.Windows.Forms.TextBox
		Me.Label16 = New System.Windows.Forms.Label
		Me.txtL99 = New System.Windows.Forms.TextBox
		Me.Label15 = New System.Windows.Forms.Label
		Me.txtZFL11 = New System.Windows.Forms.TextBox
		Me.Label14 = New System.Windows.Forms.Label
		Me.txtYFL11 = New System.Windows.Forms.TextBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.txtXFL11 = New System.Windows.Forms.TextBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.cmdCalculate = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.rbt10Grad)
		Me.GroupBox1.Controls.Add(Me.rbt2Grad)
		Me.GroupBox1.Controls.Add(Me.lstQuelle)
		Me.GroupBox1.Controls.Add(Me.lstKüvette)
		Me.GroupBox1.Controls.Add(Me.lstIntegration)
		Me.GroupBox1.Controls.Add(Me.lstDE)
		Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox1.Location = New System.Drawing.Point(282, 12)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(214, 216)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "GroupBox1"
		'
		'rbt10Grad
		'
		Me.rbt10Grad.AutoSize = True
		Me.rbt10Grad.Location = New System.Drawing.Point(104, 186)
		Me.rbt10Grad.Name = "rbt10Grad"
		Me.rbt10Grad.Size = New System.Drawing.Size(45, 20)
		Me.rbt10Grad.TabIndex = 18
		Me.rbt10Grad.TabStop = True
		Me.rbt10Grad.Text = "10°"
		Me.rbt10Grad.UseVisualStyleBackColor = True
		'
		'rbt2Grad
		'
		Me.rbt2Grad.AutoSize = True
		Me.rbt2Grad.Location = New System.Drawing.Point(11, 186)
		Me.rbt2Grad.Name = "rbt2Grad"
		Me.rbt2Grad.Size = New System.Drawing.Size(38, 20)
		Me.rbt2Grad.TabIndex = 17
		Me.rbt2Grad.TabStop = True
		Me.rbt2Grad.Text = "2°"
		Me.rbt2Grad.UseVisualStyleBackColor = True
		'
		'lstQuelle
		'
		Me.lstQuelle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstQuelle.FormattingEnabled = True
		Me.lstQuelle.Location = New System.Drawing.Point(11, 150)
		Me.lstQuelle.Name = "lstQuelle"
		Me.lstQuelle.Size = New System.Drawing.Size(197, 24)
		Me.lstQuelle.TabIndex = 16
		'
		'lstKüvette
		'
		Me.lstKüvette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstKüvette.FormattingEnabled = True
		Me.lstKüvette.Location = New System.Drawing.Point(11, 110)
		Me.lstKüvette.Name = "lstKüvette"
		Me.lstKüvette.Size = New System.Drawing.Size(197, 24)
		Me.lstKüvette.TabIndex = 15
		'
		'lstIntegration
		'
		Me.lstIntegration.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIntegration.FormattingEnabled = True
		Me.lstIntegration.Location = New System.Drawing.Point(11, 70)
		Me.lstIntegration.Name = "lstIntegration"
		Me.lstIntegration.Size = New System.Drawing.Size(197, 24)
		Me.lstIntegration.TabIndex = 13
		'
		'lstDE
		'
		Me.lstDE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstDE.FormattingEnabled = True
		Me.lstDE.Location = New System.Drawing.Point(11, 30)
		Me.lstDE.Name = "lstDE"
		Me.lstDE.Size = New System.Drawing.Size(197, 24)
		Me.lstDE.TabIndex = 12
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.Label31)
		Me.GroupBox2.Controls.Add(Me.Label30)
		Me.GroupBox2.Controls.Add(Me.Label29)
		Me.GroupBox2.Controls.Add(Me.Label28)
		Me.GroupBox2.Controls.Add(Me.Label27)
		Me.GroupBox2.Controls.Add(Me.Label26)
		Me.GroupBox2.Controls.Add(Me.Label25)
		Me.GroupBox2.Controls.Add(Me.Label24)
		Me.GroupBox2.Controls.Add(Me.txtName)
		Me.GroupBox2.Controls.Add(Me.Label11)
		Me.GroupBox2.Controls.Add(Me.Label10)
		Me.GroupBox2.Controls.Add(Me.Label9)
		Me.GroupBox2.Controls.Add(Me.Label8)
		Me.GroupBox2.Controls.Add(Me.txtDE)
		Me.GroupBox2.Controls.Add(Me.Label7)
		Me.GroupBox2.Controls.Add(Me.txtdB)
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Controls.Add(Me.txtdA)
		Me.GroupBox2.Controls.Add(Me.Label5)
		Me.GroupBox2.Controls.Add(Me.txtdL)
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Controls.Add(Me.txtB)
		Me.GroupBox2.Controls.Add(Me.Label3)
		Me.GroupBox2.Controls.Add(Me.txtA)
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.txtL)
		Me.GroupBox2.Controls.Add(Me.Label1)
		Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(264, 270)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "GroupBox2"
		'
		'Label31
		'
		Me.Label31.AutoSize = True
		Me.Label31.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label31.ForeColor = System.Drawing.Color.Red
		Me.Label31.Location = New System.Drawing.Point(241, 216)
		Me.Label31.Name = "Label31"
		Me.Label31.Size = New System.Drawing.Size(17, 22)
		Me.Label31.TabIndex = 26
		Me.Label31.Text = "*"
		'
		'Label30
		'
		Me.Label30.AutoSize = True
		Me.Label30.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label30.ForeColor = System.Drawing.Color.Red
		Me.Label30.Location = New System.Drawing.Point(241, 107)
		Me.Label30.Name = "Label30"
		Me.Label30.Size = New System.Drawing.Size(17, 22)
		Me.Label30.TabIndex = 25
		Me.Label30.Text = "*"
		'
		'Label29
		'
		Me.Label29.AutoSize = True
		Me.Label29.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label29.ForeColor = System.Drawing.Color.Red
		Me.Label29.Location = New System.Drawing.Point(241, 28)
		Me.Label29.Name = "Label29"
		Me.Label29.Size = New System.Drawing.Size(17, 22)
		Me.Label29.TabIndex = 24
		Me.Label29.Text = "*"
		'
		'Label28
		'
		Me.Label28.AutoSize = True
		Me.Label28.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label28.ForeColor = System.Drawing.Color.Red
		Me.Label28.Location = New System.Drawing.Point(241, 68)
		Me.Label28.Name = "Label28"
		Me.Label28.Size = New System.Drawing.Size(17, 22)
		Me.Label28.TabIndex = 23
		Me.Label28.Text = "*"
		'
		'Label27
		'
		Me.Label27.AutoSize = True
		Me.Label27.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label27.ForeColor = System.Drawing.Color.Red
		Me.Label27.Location = New System.Drawing.Point(104, 30)
		Me.Label27.Name = "Label27"
		Me.Label27.Size = New System.Drawing.Size(17, 22)
		Me.Label27.TabIndex = 22
		Me.Label27.Text = "*"
		'
		'Label26
		'
		Me.Label26.AutoSize = True
		Me.Label26.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label26.ForeColor = System.Drawing.Color.Red
		Me.Label26.Location = New System.Drawing.Point(104, 70)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(17, 22)
		Me.Label26.TabIndex = 21
		Me.Label26.Text = "*"
		'
		'Label25
		'
		Me.Label25.AutoSize = True
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.Red
		Me.Label25.Location = New System.Drawing.Point(104, 110)
		Me.Label25.Name = "Label25"
		Me.Label25.Size = New System.Drawing.Size(17, 22)
		Me.Label25.TabIndex = 20
		Me.Label25.Text = "*"
		'
		'Label24
		'
		Me.Label24.AutoSize = True
		Me.Label24.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label24.ForeColor = System.Drawing.Color.Red
		Me.Label24.Location = New System.Drawing.Point(104, 145)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(17, 22)
		Me.Label24.TabIndex = 19
		Me.Label24.Text = "*"
		'
		'txtName
		'
		Me.txtName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtName.Location = New System.Drawing.Point(18, 218)
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(221, 22)
		Me.txtName.TabIndex = 18
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Location = New System.Drawing.Point(18, 196)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(139, 16)
		Me.Label11.TabIndex = 17
		Me.Label11.Text = "Name des Standards"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.Label10.Location = New System.Drawing.Point(131, 73)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(16, 16)
		Me.Label10.TabIndex = 16
		Me.Label10.Text = "D"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.Label9.Location = New System.Drawing.Point(131, 33)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(16, 16)
		Me.Label9.TabIndex = 15
		Me.Label9.Text = "D"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.Label8.Location = New System.Drawing.Point(131, 113)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(16, 16)
		Me.Label8.TabIndex = 14
		Me.Label8.Text = "D"
		'
		'txtDE
		'
		Me.txtDE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDE.Location = New System.Drawing.Point(41, 147)
		Me.txtDE.Name = "txtDE"
		Me.txtDE.Size = New System.Drawing.Size(57, 22)
		Me.txtDE.TabIndex = 13
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(15, 150)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(25, 16)
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "DE"
		'
		'txtdB
		'
		Me.txtdB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtdB.Location = New System.Drawing.Point(182, 110)
		Me.txtdB.Name = "txtdB"
		Me.txtdB.Size = New System.Drawing.Size(57, 22)
		Me.txtdB.TabIndex = 11
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(143, 113)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(21, 16)
		Me.Label6.TabIndex = 10
		Me.Label6.Text = "b*"
		'
		'txtdA
		'
		Me.txtdA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtdA.Location = New System.Drawing.Point(182, 70)
		Me.txtdA.Name = "txtdA"
		Me.txtdA.Size = New System.Drawing.Size(57, 22)
		Me.txtdA.TabIndex = 9
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(143, 73)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(21, 16)
		Me.Label5.TabIndex = 8
		Me.Label5.Text = "a*"
		'
		'txtdL
		'
		Me.txtdL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtdL.Location = New System.Drawing.Point(182, 30)
		Me.txtdL.Name = "txtdL"
		Me.txtdL.Size = New System.Drawing.Size(57, 22)
		Me.txtdL.TabIndex = 7
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(143, 33)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(21, 16)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "L*"
		'
		'txtB
		'
		Me.txtB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtB.Location = New System.Drawing.Point(41, 107)
		Me.txtB.Name = "txtB"
		Me.txtB.Size = New System.Drawing.Size(57, 22)
		Me.txtB.TabIndex = 5
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(15, 113)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(21, 16)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "b*"
		'
		'txtA
		'
		Me.txtA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtA.Location = New System.Drawing.Point(41, 70)
		Me.txtA.Name = "txtA"
		Me.txtA.Size = New System.Drawing.Size(57, 22)
		Me.txtA.TabIndex = 3
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(15, 73)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(21, 16)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "a*"
		'
		'txtL
		'
		Me.txtL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtL.Location = New System.Drawing.Point(41, 30)
		Me.txtL.Name = "txtL"
		Me.txtL.Size = New System.Drawing.Size(57, 22)
		Me.txtL.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(15, 33)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(21, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "L*"
		'
		'cmdOK
		'
		Me.cmdOK.Image = My.Resources.Resources.ok
		Me.cmdOK.Location = New System.Drawing.Point(438, 242)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(40, 40)
		Me.cmdOK.TabIndex = 2001
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdAbbrechen
		'
		Me.cmdAbbrechen.Image = My.Resources.Resources.ende
		Me.cmdAbbrechen.Location = New System.Drawing.Point(293, 242)
		Me.cmdAbbrechen.Name = "cmdAbbrechen"
		Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
		Me.cmdAbbrechen.TabIndex = 2002
		Me.cmdAbbrechen.UseVisualStyleBackColor = True
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.txtZA)
		Me.GroupBox3.Controls.Add(Me.Label21)
		Me.GroupBox3.Controls.Add(Me.txtYA)
		Me.GroupBox3.Controls.Add(Me.Label22)
		Me.GroupBox3.Controls.Add(Me.txtXA)
		Me.GroupBox3.Controls.Add(Me.Label23)
		Me.GroupBox3.Controls.Add(Me.txtZObs)
		Me.GroupBox3.Controls.Add(Me.Label20)
		Me.GroupBox3.Controls.Add(Me.txtYObs)
		Me.GroupBox3.Controls.Add(Me.Label19)
		Me.GroupBox3.Controls.Add(Me.txtXObs)
		Me.GroupBox3.Controls.Add(Me.Label18)
		Me.GroupBox3.Controls.Add(Me.txtb99)
		Me.GroupBox3.Controls.Add(Me.Label17)
		Me.GroupBox3.Controls.Add(Me.txta99)
		Me.GroupBox3.Controls.Add(Me.Label16)
		Me.GroupBox3.Controls.Add(Me.txtL99)
		Me.GroupBox3.Controls.Add(Me.Label15)
		Me.GroupBox3.Controls.Add(Me.txtZFL11)
		Me.GroupBox3.Controls.Add(Me.Label14)
		Me.GroupBox3.Controls.Add(Me.txtYFL11)
		Me.GroupBox3.Controls.Add(Me.Label13)
		Me.GroupBox3.Controls.Add(Me.txtXFL11)
		Me.GroupBox3.Controls.Add(Me.Label12)
		Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox3.Location = New System.Drawing.Point(511, 12)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(322, 270)
		Me.GroupBox3.TabIndex = 2003
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "GroupBox3"
		'
		'txtZA
		'
		Me.txtZA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtZA.Location = New System.Drawing.Point(245, 75)
		Me.txtZA.Name = "txtZA"
		Me.txtZA.Size = New System.Drawing.Size(57, 22)
		Me.txtZA.TabIndex = 25
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.Location = New System.Drawing.Point(195, 78)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(32, 16)
		Me.Label21.TabIndex = 24
		Me.Label21.Text = "Z(A)"
		'
		'txtYA
		'
		Me.txtYA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtYA.Location = New System.Drawing.Point(245, 48)
		Me.txtYA.Name = "txtYA"
		Me.txtYA.Size = New System.Drawing.Size(57, 22)
		Me.txtYA.TabIndex = 23
		'
		'Label22
		'
		Me.Label22.AutoSize = True
		Me.Label22.Location = New System.Drawing.Point(195, 51)
		Me.Label22.Name = "Label22"
		Me.Label22.Size = New System.Drawing.Size(33, 16)
		Me.Label22.TabIndex = 22
		Me.Label22.Text = "Y(A)"
		'
		'txtXA
		'
		Me.txtXA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXA.Location = New System.Drawing.Point(245, 21)
		Me.txtXA.Name = "txtXA"
		Me.txtXA.Size = New System.Drawing.Size(57, 22)
		Me.txtXA.TabIndex = 21
		'
		'Label23
		'
		Me.Label23.AutoSize = True
		Me.Label23.Location = New System.Drawing.Point(195, 24)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(34, 16)
		Me.Label23.TabIndex = 20
		Me.Label23.Text = "X(A)"
		'
		'txtZObs
		'
		Me.txtZObs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtZObs.Location = New System.Drawing.Point(94, 237)
		Me.txtZObs.Name = "txtZObs"
		Me.txtZObs.Size = New System.Drawing.Size(57, 22)
		Me.txtZObs.TabIndex = 19
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.Location = New System.Drawing.Point(29, 240)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(47, 16)
		Me.Label20.TabIndex = 18
		Me.Label20.Text = "Z(Obs)"
		'
		'txtYObs
		'
		Me.txtYObs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtYObs.Location = New System.Drawing.Point(94, 210)
		Me.txtYObs.Name = "txtYObs"
		Me.txtYObs.Size = New System.Drawing.Size(57, 22)
		Me.txtYObs.TabIndex = 17
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.Location = New System.Drawing.Point(29, 213)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(48, 16)
		Me.Label19.TabIndex = 16
		Me.Label19.Text = "Y(Obs)"
		'
		'txtXObs
		'
		Me.txtXObs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXObs.Location = New System.Drawing.Point(94, 183)
		Me.txtXObs.Name = "txtXObs"
		Me.txtXObs.Size = New System.Drawing.Size(57, 22)
		Me.txtXObs.TabIndex = 15
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.Location = New System.Drawing.Point(29, 186)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(49, 16)
		Me.Label18.TabIndex = 14
		Me.Label18.Text = "X(Obs)"
		'
		'txtb99
		'
		Me.txtb99.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtb99.Location = New System.Drawing.Point(94, 156)
		Me.txtb99.Name = "txtb99"
		Me.txtb99.Size = New System.Drawing.Size(57, 22)
		Me.txtb99.TabIndex = 13
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.Location = New System.Drawing.Point(23, 159)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(60, 16)
		Me.Label17.TabIndex = 12
		Me.Label17.Text = "b(DIN99)"
		'
		'txta99
		'
		Me.txta99.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txta99.Location = New System.Drawing.Point(94, 129)
		Me.txta99.Name = "txta99"
		Me.txta99.Size = New System.Drawing.Size(57, 22)
		Me.txta99.TabIndex = 11
		'
		'Label16
		'
		Me.Label16.AutoSize = True
		Me.Label16.Location = New System.Drawing.Point(23, 132)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(60, 16)
		Me.Label16.TabIndex = 10
		Me.Label16.Text = "a(DIN99)"
		'
		'txtL99
		'
		Me.txtL99.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtL99.Location = New System.Drawing.Point(94, 102)
		Me.txtL99.Name = "txtL99"
		Me.txtL99.Size = New System.Drawing.Size(57, 22)
		Me.txtL99.TabIndex = 9
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.Location = New System.Drawing.Point(23, 105)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(60, 16)
		Me.Label15.TabIndex = 8
		Me.Label15.Text = "L(DIN99)"
		'
		'txtZFL11
		'
		Me.txtZFL11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtZFL11.Location = New System.Drawing.Point(94, 75)
		Me.txtZFL11.Name = "txtZFL11"
		Me.txtZFL11.Size = New System.Drawing.Size(57, 22)
		Me.txtZFL11.TabIndex = 7
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.Location = New System.Drawing.Point(23, 78)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(52, 16)
		Me.Label14.TabIndex = 6
		Me.Label14.Text = "Z(FL11)"
		'
		'txtYFL11
		'
		Me.txtYFL11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtYFL11.Location = New System.Drawing.Point(94, 48)
		Me.txtYFL11.Name = "txtYFL11"
		Me.txtYFL11.Size = New System.Drawing.Size(57, 22)
		Me.txtYFL11.TabIndex = 5
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Location = New System.Drawing.Point(23, 51)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(53, 16)
		Me.Label13.TabIndex = 4
		Me.Label13.Text = "Y(FL11)"
		'
		'txtXFL11
		'
		Me.txtXFL11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXFL11.Location = New System.Drawing.Point(94, 21)
		Me.txtXFL11.Name = "txtXFL11"
		Me.txtXFL11.Size = New System.Drawing.Size(57, 22)
		Me.txtXFL11.TabIndex = 3
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(23, 24)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(54, 16)
		Me.Label12.TabIndex = 2
		Me.Label12.Text = "X(FL11)"
		'
		'cmdCalculate
		'
		Me.cmdCalculate.Image = My.Resources.Resources.calc
		Me.cmdCalculate.Location = New System.Drawing.Point(368, 242)
		Me.cmdCalculate.Name = "cmdCalculate"
		Me.cmdCalculate.Size = New System.Drawing.Size(40, 40)
		Me.cmdCalculate.TabIndex = 2004
		Me.cmdCalculate.UseVisualStyleBackColor = True
		'
		'frmFarbstandard
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ControlLight
		Me.ClientSize = New System.Drawing.Size(854, 297)
		Me.Controls.Add(Me.cmdCalculate)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.cmdAbbrechen)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFarbstandard"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = "frmFarbstandard"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtdL As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents txtB As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txtA As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtL As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstDE As System.Windows.Forms.ComboBox
    Public WithEvents txtdB As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents txtdA As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents rbt10Grad As System.Windows.Forms.RadioButton
    Public WithEvents rbt2Grad As System.Windows.Forms.RadioButton
    Public WithEvents lstQuelle As System.Windows.Forms.ComboBox
    Public WithEvents lstKüvette As System.Windows.Forms.ComboBox
    Public WithEvents lstIntegration As System.Windows.Forms.ComboBox
    Public WithEvents txtDE As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents txtZFL11 As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents txtYFL11 As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents txtXFL11 As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents txtb99 As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents txta99 As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents txtL99 As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents txtZObs As System.Windows.Forms.TextBox
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents txtYObs As System.Windows.Forms.TextBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents txtXObs As System.Windows.Forms.TextBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents txtZA As System.Windows.Forms.TextBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents txtYA As System.Windows.Forms.TextBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents txtXA As System.Windows.Forms.TextBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents cmdCalculate As System.Windows.Forms.Button
End Class
