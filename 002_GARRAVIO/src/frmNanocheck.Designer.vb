Partial Class frmNanocheck
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNanocheck))
Me.GroupBox1 = New System.Windows.Forms.GroupBox
Me.cmdDelete = New System.Windows.Forms.Button
Me.lstLots = New System.Windows.Forms.ComboBox
Me.GroupBox2 = New System.Windows.Forms.GroupBox
Me.txtDelta1_8 = New System.Windows.Forms.TextBox
Me.txtDelta1_7 = New System.Windows.Forms.TextBox
Me.txtDelta1_6 = New System.Windows.Forms.TextBox
Me.txtDelta1_5 = New System.Windows.Forms.TextBox
Me.txtDelta1_4 = New System.Windows.Forms.TextBox
Me.txtDelta1_3 = New System.Windows.Forms.TextBox
Me.txtDelta1_2 = New System.Windows.Forms.TextBox
Me.txtDelta1_1 = New System.Windows.Forms.TextBox
Me.Label6 = New System.Windows.Forms.Label
Me.txtDelta2_8 = New System.Windows.Forms.TextBox
Me.txtDelta2_7 = New System.Windows.Forms.TextBox
Me.txtDelta2_6 = New System.Windows.Forms.TextBox
Me.txtDelta2_5 = New System.Windows.Forms.TextBox
Me.txtDelta2_4 = New System.Windows.Forms.TextBox
Me.txtDelta2_3 = New System.Windows.Forms.TextBox
Me.txtDelta2_2 = New System.Windows.Forms.TextBox
Me.txtDelta2_1 = New System.Windows.Forms.TextBox
Me.Label5 = New System.Windows.Forms.Label
Me.lstYear = New System.Windows.Forms.ComboBox
Me.lstMonth = New System.Windows.Forms.ComboBox
Me.Label4 = New System.Windows.Forms.Label
Me.Label3 = New System.Windows.Forms.Label
Me.Label2 = New System.Windows.Forms.Label
Me.Label1 = New System.Windows.Forms.Label
Me.txtLOT2 = New System.Windows.Forms.TextBox
Me.txtWL8 = New System.Windows.Forms.TextBox
Me.txtWL7 = New System.Windows.Forms.TextBox
Me.txtWL6 = New System.Windows.Forms.TextBox
Me.txtWL5 = New System.Windows.Forms.TextBox
Me.txtWL4 = New System.Windows.Forms.TextBox
Me.txtWL3 = New System.Windows.Forms.TextBox
Me.txtWL2 = New System.Windows.Forms.TextBox
Me.txtWL1 = New System.Windows.Forms.TextBox
Me.txtSample2_8 = New System.Windows.Forms.TextBox
Me.txtSample1_8 = New System.Windows.Forms.TextBox
Me.txtSample2_7 = New System.Windows.Forms.TextBox
Me.txtSample1_7 = New System.Windows.Forms.TextBox
Me.txtSample2_6 = New System.Windows.Forms.TextBox
Me.txtSample1_6 = New System.Windows.Forms.TextBox
Me.txtSample2_5 = New System.Windows.Forms.TextBox
Me.txtSample1_5 = New System.Windows.Forms.TextBox
Me.txtSample2_4 = New System.Windows.Forms.TextBox
Me.txtSample1_4 = New System.Windows.Forms.TextBox
Me.txtSample2_3 = New System.Windows.Forms.TextBox
Me.txtSample1_3 = New System.Windows.Forms.TextBox
Me.txtSample2_2 = New System.Windows.Forms.TextBox
Me.txtSample1_2 = New System.Windows.Forms.TextBox
Me.txtSample2_1 = New System.Windows.Forms.TextBox
Me.txtSample1_1 = New System.Windows.Forms.TextBox
Me.Label10 = New System.Windows.Forms.Label
Me.Label9 = New System.Windows.Forms.Label
Me.txtDate = New System.Windows.Forms.TextBox
Me.GroupBox3 = New System.Windows.Forms.GroupBox
Me.cmdAll = New System.Windows.Forms.Button
Me.lstLots2 = New System.Windows.Forms.ComboBox
Me.cmdInternet = New System.Windows.Forms.Button
Me.cmdBeipackzettel = New System.Windows.Forms.Button
Me.cmdOK = New System.Windows.Forms.Button
Me.cmdBeenden = New System.Windows.Forms.Button
Me.GroupBox1.SuspendLayout()
Me.GroupBox2.SuspendLayout()
Me.GroupBox3.SuspendLayout()
Me.SuspendLayout()
'
'GroupBox1
'
Me.GroupBox1.Controls.Add(Me.cmdDelete)
Me.GroupBox1.Controls.Add(Me.lstLots)
Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
Me.GroupBox1.Location = New System.Drawing.Point(21, 25)
Me.GroupBox1.Name = "GroupBox1"
Me.GroupBox1.Size = New System.Drawing.Size(222, 87)
Me.GroupBox1.TabIndex = 0
Me.GroupBox1.TabStop = False
Me.GroupBox1.Text = "GroupBox1"
'
'cmdDelete
'
Me.cmdDelete.Image = My.Resources.Resources.Muell
Me.cmdDelete.Location = New System.Drawing.Point(171, 26)
Me.cmdDelete.Name = "cmdDelete"
Me.cmdDelete.Size = New System.Drawing.Size(40, 40)
Me.cmdDelete.TabIndex = 5001
Me.cmdDelete.UseVisualStyleBackColor = True
'
'lstLots
'
Me.lstLots.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.lstLots.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstLots.FormattingEnabled = True
Me.lstLots.Location = New System.Drawing.Point(9, 35)
Me.lstLots.Name = "lstLots"
Me.lstLots.Size = New System.Drawing.Size(133, 24)
Me.lstLots.TabIndex = 300
'
'GroupBox2
'
Me.GroupBox2.Controls.Add(Me.txtDelta1_8)
Me.GroupBox2.Controls.Add(Me.txtDelta1_7)
Me.GroupBox2.Controls.Add(Me.txtDelta1_6)
Me.GroupBox2.Controls.Add(Me.txtDelta1_5)
Me.GroupBox2.Controls.Add(Me.txtDelta1_4)
Me.GroupBox2.Controls.Add(Me.txtDelta1_3)
Me.GroupBox2.Controls.Add(Me.txtDelta1_2)
Me.GroupBox2.Controls.Add(Me.txtDelta1_1)
Me.GroupBox2.Controls.Add(Me.Label6)
Me.GroupBox2.Controls.Add(Me.txtDelta2_8)
Me.GroupBox2.Controls.Add(Me.txtDelta2_7)
Me.GroupBox2.Controls.Add(Me.txtDelta2_6)
Me.GroupBox2.Controls.Add(Me.txtDelta2_5)
Me.GroupBox2.Controls.Add(Me.txtDelta2_4)
Me.GroupBox2.Controls.Add(Me.txtDelta2_3)
Me.GroupBox2.Controls.Add(Me.txtDelta2_2)
Me.GroupBox2.Controls.Add(Me.txtDelta2_1)
Me.GroupBox2.Controls.Add(Me.Label5)
Me.GroupBox2.Controls.Add(Me.lstYear)
Me.GroupBox2.Controls.Add(Me.lstMonth)
Me.GroupBox2.Controls.Add(Me.Label4)
Me.GroupBox2.Controls.Add(Me.Label3)
Me.GroupBox2.Controls.Add(Me.Label2)
Me.GroupBox2.Controls.Add(Me.Label1)
Me.GroupBox2.Controls.Add(Me.txtLOT2)
Me.GroupBox2.Controls.Add(Me.txtWL8)
Me.GroupBox2.Controls.Add(Me.txtWL7)
Me.GroupBox2.Controls.Add(Me.txtWL6)
Me.GroupBox2.Controls.Add(Me.txtWL5)
Me.GroupBox2.Controls.Add(Me.txtWL4)
Me.GroupBox2.Controls.Add(Me.txtWL3)
Me.GroupBox2.Controls.Add(Me.txtWL2)
Me.GroupBox2.Controls.Add(Me.txtWL1)
Me.GroupBox2.Controls.Add(Me.txtSample2_8)
Me.GroupBox2.Controls.Add(Me.txtSample1_8)
Me.GroupBox2.Controls.Add(Me.txtSample2_7)
Me.GroupBox2.Controls.Add(Me.txtSample1_7)
Me.GroupBox2.Controls.Add(Me.txtSample2_6)
Me.GroupBox2.Controls.Add(Me.txtSample1_6)
Me.GroupBox2.Controls.Add(Me.txtSample2_5)
Me.GroupBox2.Controls.Add(Me.txtSample1_5)
Me.GroupBox2.Controls.Add(Me.txtSample2_4)
Me.GroupBox2.Controls.Add(Me.txtSample1_4)
Me.GroupBox2.Controls.Add(Me.txtSample2_3)
Me.GroupBox2.Controls.Add(Me.txtSample1_3)
Me.GroupBox2.Controls.Add(Me.txtSample2_2)
Me.GroupBox2.Controls.Add(Me.txtSample1_2)
Me.GroupBox2.Controls.Add(Me.txtSample2_1)
Me.GroupBox2.Controls.Add(Me.txtSample1_1)
Me.GroupBox2.Controls.Add(Me.Label10)
Me.GroupBox2.Controls.Add(Me.Label9)
Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
Me.GroupBox2.Location = New System.Drawing.Point(265, 25)
Me.GroupBox2.Name = "GroupBox2"
Me.GroupBox2.Size = New System.Drawing.Size(397, 335)
Me.GroupBox2.TabIndex = 1
Me.GroupBox2.TabStop = False
Me.GroupBox2.Text = "GroupBox2"
'
'txtDelta1_8
'
Me.txtDelta1_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_8.Location = New System.Drawing.Point(170, 247)
Me.txtDelta1_8.Name = "txtDelta1_8"
Me.txtDelta1_8.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_8.TabIndex = 870
'
'txtDelta1_7
'
Me.txtDelta1_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_7.Location = New System.Drawing.Point(170, 219)
Me.txtDelta1_7.Name = "txtDelta1_7"
Me.txtDelta1_7.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_7.TabIndex = 869
'
'txtDelta1_6
'
Me.txtDelta1_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_6.Location = New System.Drawing.Point(170, 191)
Me.txtDelta1_6.Name = "txtDelta1_6"
Me.txtDelta1_6.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_6.TabIndex = 868
'
'txtDelta1_5
'
Me.txtDelta1_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_5.Location = New System.Drawing.Point(170, 163)
Me.txtDelta1_5.Name = "txtDelta1_5"
Me.txtDelta1_5.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_5.TabIndex = 867
'
'txtDelta1_4
'
Me.txtDelta1_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_4.Location = New System.Drawing.Point(170, 135)
Me.txtDelta1_4.Name = "txtDelta1_4"
Me.txtDelta1_4.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_4.TabIndex = 866
'
'txtDelta1_3
'
Me.txtDelta1_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_3.Location = New System.Drawing.Point(170, 107)
Me.txtDelta1_3.Name = "txtDelta1_3"
Me.txtDelta1_3.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_3.TabIndex = 865
'
'txtDelta1_2
'
Me.txtDelta1_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_2.Location = New System.Drawing.Point(170, 79)
Me.txtDelta1_2.Name = "txtDelta1_2"
Me.txtDelta1_2.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_2.TabIndex = 864
'
'txtDelta1_1
'
Me.txtDelta1_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta1_1.Location = New System.Drawing.Point(170, 50)
Me.txtDelta1_1.Name = "txtDelta1_1"
Me.txtDelta1_1.Size = New System.Drawing.Size(54, 22)
Me.txtDelta1_1.TabIndex = 863
'
'Label6
'
Me.Label6.AutoSize = True
Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label6.ForeColor = System.Drawing.Color.Navy
Me.Label6.Location = New System.Drawing.Point(167, 18)
Me.Label6.Name = "Label6"
Me.Label6.Size = New System.Drawing.Size(46, 15)
Me.Label6.TabIndex = 862
Me.Label6.Text = "Delta 1"
'
'txtDelta2_8
'
Me.txtDelta2_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_8.Location = New System.Drawing.Point(327, 247)
Me.txtDelta2_8.Name = "txtDelta2_8"
Me.txtDelta2_8.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_8.TabIndex = 861
'
'txtDelta2_7
'
Me.txtDelta2_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_7.Location = New System.Drawing.Point(327, 219)
Me.txtDelta2_7.Name = "txtDelta2_7"
Me.txtDelta2_7.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_7.TabIndex = 860
'
'txtDelta2_6
'
Me.txtDelta2_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_6.Location = New System.Drawing.Point(327, 191)
Me.txtDelta2_6.Name = "txtDelta2_6"
Me.txtDelta2_6.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_6.TabIndex = 859
'
'txtDelta2_5
'
Me.txtDelta2_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_5.Location = New System.Drawing.Point(327, 163)
Me.txtDelta2_5.Name = "txtDelta2_5"
Me.txtDelta2_5.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_5.TabIndex = 858
'
'txtDelta2_4
'
Me.txtDelta2_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_4.Location = New System.Drawing.Point(327, 135)
Me.txtDelta2_4.Name = "txtDelta2_4"
Me.txtDelta2_4.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_4.TabIndex = 857
'
'txtDelta2_3
'
Me.txtDelta2_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_3.Location = New System.Drawing.Point(327, 107)
Me.txtDelta2_3.Name = "txtDelta2_3"
Me.txtDelta2_3.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_3.TabIndex = 856
'
'txtDelta2_2
'
Me.txtDelta2_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_2.Location = New System.Drawing.Point(327, 79)
Me.txtDelta2_2.Name = "txtDelta2_2"
Me.txtDelta2_2.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_2.TabIndex = 855
'
'txtDelta2_1
'
Me.txtDelta2_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDelta2_1.Location = New System.Drawing.Point(327, 50)
Me.txtDelta2_1.Name = "txtDelta2_1"
Me.txtDelta2_1.Size = New System.Drawing.Size(54, 22)
Me.txtDelta2_1.TabIndex = 854
'
'Label5
'
Me.Label5.AutoSize = True
Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label5.ForeColor = System.Drawing.Color.Red
Me.Label5.Location = New System.Drawing.Point(324, 18)
Me.Label5.Name = "Label5"
Me.Label5.Size = New System.Drawing.Size(46, 15)
Me.Label5.TabIndex = 853
Me.Label5.Text = "Delta 2"
'
'lstYear
'
Me.lstYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.lstYear.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstYear.FormattingEnabled = True
Me.lstYear.Location = New System.Drawing.Point(158, 302)
Me.lstYear.Name = "lstYear"
Me.lstYear.Size = New System.Drawing.Size(60, 23)
Me.lstYear.TabIndex = 852
'
'lstMonth
'
Me.lstMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.lstMonth.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstMonth.FormattingEnabled = True
Me.lstMonth.Location = New System.Drawing.Point(110, 302)
Me.lstMonth.Name = "lstMonth"
Me.lstMonth.Size = New System.Drawing.Size(45, 23)
Me.lstMonth.TabIndex = 851
'
'Label4
'
Me.Label4.AutoSize = True
Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label4.ForeColor = System.Drawing.Color.Black
Me.Label4.Location = New System.Drawing.Point(229, 309)
Me.Label4.Name = "Label4"
Me.Label4.Size = New System.Drawing.Size(45, 15)
Me.Label4.TabIndex = 39
Me.Label4.Text = "Label4"
'
'Label3
'
Me.Label3.AutoSize = True
Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label3.ForeColor = System.Drawing.Color.Black
Me.Label3.Location = New System.Drawing.Point(229, 280)
Me.Label3.Name = "Label3"
Me.Label3.Size = New System.Drawing.Size(45, 15)
Me.Label3.TabIndex = 38
Me.Label3.Text = "Label3"
'
'Label2
'
Me.Label2.AutoSize = True
Me.Label2.ForeColor = System.Drawing.Color.Navy
Me.Label2.Location = New System.Drawing.Point(11, 305)
Me.Label2.Name = "Label2"
Me.Label2.Size = New System.Drawing.Size(51, 16)
Me.Label2.TabIndex = 37
Me.Label2.Text = "Label2"
'
'Label1
'
Me.Label1.AutoSize = True
Me.Label1.ForeColor = System.Drawing.Color.Navy
Me.Label1.Location = New System.Drawing.Point(11, 282)
Me.Label1.Name = "Label1"
Me.Label1.Size = New System.Drawing.Size(51, 16)
Me.Label1.TabIndex = 36
Me.Label1.Text = "Label1"
'
'txtLOT2
'
Me.txtLOT2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtLOT2.Location = New System.Drawing.Point(110, 276)
Me.txtLOT2.Name = "txtLOT2"
Me.txtLOT2.Size = New System.Drawing.Size(108, 22)
Me.txtLOT2.TabIndex = 850
'
'txtWL8
'
Me.txtWL8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL8.Location = New System.Drawing.Point(14, 247)
Me.txtWL8.Name = "txtWL8"
Me.txtWL8.Size = New System.Drawing.Size(84, 22)
Me.txtWL8.TabIndex = 670
'
'txtWL7
'
Me.txtWL7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL7.Location = New System.Drawing.Point(14, 219)
Me.txtWL7.Name = "txtWL7"
Me.txtWL7.Size = New System.Drawing.Size(84, 22)
Me.txtWL7.TabIndex = 660
'
'txtWL6
'
Me.txtWL6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL6.Location = New System.Drawing.Point(14, 189)
Me.txtWL6.Name = "txtWL6"
Me.txtWL6.Size = New System.Drawing.Size(84, 22)
Me.txtWL6.TabIndex = 650
'
'txtWL5
'
Me.txtWL5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL5.Location = New System.Drawing.Point(14, 163)
Me.txtWL5.Name = "txtWL5"
Me.txtWL5.Size = New System.Drawing.Size(84, 22)
Me.txtWL5.TabIndex = 640
'
'txtWL4
'
Me.txtWL4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL4.Location = New System.Drawing.Point(14, 135)
Me.txtWL4.Name = "txtWL4"
Me.txtWL4.Size = New System.Drawing.Size(84, 22)
Me.txtWL4.TabIndex = 630
'
'txtWL3
'
Me.txtWL3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL3.Location = New System.Drawing.Point(14, 107)
Me.txtWL3.Name = "txtWL3"
Me.txtWL3.Size = New System.Drawing.Size(84, 22)
Me.txtWL3.TabIndex = 620
'
'txtWL2
'
Me.txtWL2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL2.Location = New System.Drawing.Point(14, 79)
Me.txtWL2.Name = "txtWL2"
Me.txtWL2.Size = New System.Drawing.Size(84, 22)
Me.txtWL2.TabIndex = 610
'
'txtWL1
'
Me.txtWL1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtWL1.Location = New System.Drawing.Point(14, 50)
Me.txtWL1.Name = "txtWL1"
Me.txtWL1.Size = New System.Drawing.Size(84, 22)
Me.txtWL1.TabIndex = 600
'
'txtSample2_8
'
Me.txtSample2_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_8.Location = New System.Drawing.Point(257, 247)
Me.txtSample2_8.Name = "txtSample2_8"
Me.txtSample2_8.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_8.TabIndex = 840
'
'txtSample1_8
'
Me.txtSample1_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_8.Location = New System.Drawing.Point(110, 247)
Me.txtSample1_8.Name = "txtSample1_8"
Me.txtSample1_8.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_8.TabIndex = 760
'
'txtSample2_7
'
Me.txtSample2_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_7.Location = New System.Drawing.Point(257, 219)
Me.txtSample2_7.Name = "txtSample2_7"
Me.txtSample2_7.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_7.TabIndex = 830
'
'txtSample1_7
'
Me.txtSample1_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_7.Location = New System.Drawing.Point(110, 219)
Me.txtSample1_7.Name = "txtSample1_7"
Me.txtSample1_7.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_7.TabIndex = 750
'
'txtSample2_6
'
Me.txtSample2_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_6.Location = New System.Drawing.Point(257, 191)
Me.txtSample2_6.Name = "txtSample2_6"
Me.txtSample2_6.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_6.TabIndex = 820
'
'txtSample1_6
'
Me.txtSample1_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_6.Location = New System.Drawing.Point(110, 191)
Me.txtSample1_6.Name = "txtSample1_6"
Me.txtSample1_6.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_6.TabIndex = 740
'
'txtSample2_5
'
Me.txtSample2_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_5.Location = New System.Drawing.Point(257, 163)
Me.txtSample2_5.Name = "txtSample2_5"
Me.txtSample2_5.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_5.TabIndex = 810
'
'txtSample1_5
'
Me.txtSample1_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_5.Location = New System.Drawing.Point(110, 163)
Me.txtSample1_5.Name = "txtSample1_5"
Me.txtSample1_5.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_5.TabIndex = 730
'
'txtSample2_4
'
Me.txtSample2_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_4.Location = New System.Drawing.Point(257, 135)
Me.txtSample2_4.Name = "txtSample2_4"
Me.txtSample2_4.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_4.TabIndex = 800
'
'txtSample1_4
'
Me.txtSample1_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_4.Location = New System.Drawing.Point(110, 135)
Me.txtSample1_4.Name = "txtSample1_4"
Me.txtSample1_4.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_4.TabIndex = 720
'
'txtSample2_3
'
Me.txtSample2_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_3.Location = New System.Drawing.Point(257, 107)
Me.txtSample2_3.Name = "txtSample2_3"
Me.txtSample2_3.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_3.TabIndex = 790
'
'txtSample1_3
'
Me.txtSample1_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_3.Location = New System.Drawing.Point(110, 107)
Me.txtSample1_3.Name = "txtSample1_3"
Me.txtSample1_3.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_3.TabIndex = 710
'
'txtSample2_2
'
Me.txtSample2_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_2.Location = New System.Drawing.Point(257, 79)
Me.txtSample2_2.Name = "txtSample2_2"
Me.txtSample2_2.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_2.TabIndex = 780
'
'txtSample1_2
'
Me.txtSample1_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_2.Location = New System.Drawing.Point(110, 79)
Me.txtSample1_2.Name = "txtSample1_2"
Me.txtSample1_2.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_2.TabIndex = 700
'
'txtSample2_1
'
Me.txtSample2_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample2_1.Location = New System.Drawing.Point(257, 50)
Me.txtSample2_1.Name = "txtSample2_1"
Me.txtSample2_1.Size = New System.Drawing.Size(54, 22)
Me.txtSample2_1.TabIndex = 770
'
'txtSample1_1
'
Me.txtSample1_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtSample1_1.Location = New System.Drawing.Point(110, 50)
Me.txtSample1_1.Name = "txtSample1_1"
Me.txtSample1_1.Size = New System.Drawing.Size(54, 22)
Me.txtSample1_1.TabIndex = 690
'
'Label10
'
Me.Label10.AutoSize = True
Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label10.ForeColor = System.Drawing.Color.Red
Me.Label10.Location = New System.Drawing.Point(254, 18)
Me.Label10.Name = "Label10"
Me.Label10.Size = New System.Drawing.Size(52, 15)
Me.Label10.TabIndex = 9
Me.Label10.Text = "Label10"
'
'Label9
'
Me.Label9.AutoSize = True
Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label9.ForeColor = System.Drawing.Color.Navy
Me.Label9.Location = New System.Drawing.Point(107, 18)
Me.Label9.Name = "Label9"
Me.Label9.Size = New System.Drawing.Size(45, 15)
Me.Label9.TabIndex = 8
Me.Label9.Text = "Label9"
'
'txtDate
'
Me.txtDate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtDate.Location = New System.Drawing.Point(21, 346)
Me.txtDate.Name = "txtDate"
Me.txtDate.Size = New System.Drawing.Size(84, 22)
Me.txtDate.TabIndex = 860
Me.txtDate.Visible = False
'
'GroupBox3
'
Me.GroupBox3.Controls.Add(Me.cmdAll)
Me.GroupBox3.Controls.Add(Me.lstLots2)
Me.GroupBox3.Controls.Add(Me.cmdInternet)
Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
Me.GroupBox3.Location = New System.Drawing.Point(21, 132)
Me.GroupBox3.Name = "GroupBox3"
Me.GroupBox3.Size = New System.Drawing.Size(222, 151)
Me.GroupBox3.TabIndex = 2
Me.GroupBox3.TabStop = False
Me.GroupBox3.Text = "GroupBox3"
'
'cmdAll
'
Me.cmdAll.ForeColor = System.Drawing.Color.Navy
Me.cmdAll.Location = New System.Drawing.Point(10, 59)
Me.cmdAll.Name = "cmdAll"
Me.cmdAll.Size = New System.Drawing.Size(202, 33)
Me.cmdAll.TabIndex = 201
Me.cmdAll.Text = "alle"
Me.cmdAll.UseVisualStyleBackColor = True
'
'lstLots2
'
Me.lstLots2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.lstLots2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstLots2.FormattingEnabled = True
Me.lstLots2.Location = New System.Drawing.Point(9, 21)
Me.lstLots2.Name = "lstLots2"
Me.lstLots2.Size = New System.Drawing.Size(202, 24)
Me.lstLots2.TabIndex = 200
'
'cmdInternet
'
Me.cmdInternet.ForeColor = System.Drawing.Color.Navy
Me.cmdInternet.Location = New System.Drawing.Point(9, 101)
Me.cmdInternet.Name = "cmdInternet"
Me.cmdInternet.Size = New System.Drawing.Size(202, 33)
Me.cmdInternet.TabIndex = 100
Me.cmdInternet.Text = "Internet"
Me.cmdInternet.UseVisualStyleBackColor = True
'
'cmdBeipackzettel
'
Me.cmdBeipackzettel.Location = New System.Drawing.Point(30, 301)
Me.cmdBeipackzettel.Name = "cmdBeipackzettel"
Me.cmdBeipackzettel.Size = New System.Drawing.Size(202, 33)
Me.cmdBeipackzettel.TabIndex = 400
Me.cmdBeipackzettel.Text = "Aus Beipackzettel"
Me.cmdBeipackzettel.UseVisualStyleBackColor = True
'
'cmdOK
'
Me.cmdOK.Image = My.Resources.Resources.ok
Me.cmdOK.Location = New System.Drawing.Point(411, 366)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.Size = New System.Drawing.Size(42, 41)
Me.cmdOK.TabIndex = 870
Me.cmdOK.UseVisualStyleBackColor = True
'
'cmdBeenden
'
Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
Me.cmdBeenden.Location = New System.Drawing.Point(111, 367)
Me.cmdBeenden.Name = "cmdBeenden"
Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
Me.cmdBeenden.TabIndex = 880
Me.cmdBeenden.UseVisualStyleBackColor = True
'
'frmNanocheck
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.ControlLight
Me.ClientSize = New System.Drawing.Size(670, 418)
Me.Controls.Add(Me.cmdBeenden)
Me.Controls.Add(Me.cmdOK)
Me.Controls.Add(Me.cmdBeipackzettel)
Me.Controls.Add(Me.txtDate)
Me.Controls.Add(Me.GroupBox3)
Me.Controls.Add(Me.GroupBox2)
Me.Controls.Add(Me.GroupBox1)
Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "frmNanocheck"
Me.ShowIcon = False
Me.ShowInTaskbar = False
Me.Text = "frmNanocheck"
Me.GroupBox1.ResumeLayout(False)
Me.GroupBox2.ResumeLayout(False)
Me.GroupBox2.PerformLayout()
Me.GroupBox3.ResumeLayout(False)
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
End Class
