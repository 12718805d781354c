Partial Class frmStandard
    Inherits System.Windows.Forms.Form

    'Wichtig für den Windows Form-Designer.
    'Das Bearbeiten mit dem Windows Form-Designer ist möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStandard))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.rdbEBC = New System.Windows.Forms.RadioButton()
		Me.rdbNTU = New System.Windows.Forms.RadioButton()
		Me.cmdTrübung = New System.Windows.Forms.Button()
		Me.cmdWeiter = New System.Windows.Forms.Button()
		Me.cmdStop = New System.Windows.Forms.Button()
		Me.lstMethoden = New System.Windows.Forms.ComboBox()
		Me.chkNTU = New System.Windows.Forms.CheckBox()
		Me.chkNeuNull = New System.Windows.Forms.CheckBox()
		Me.lblEinheit = New System.Windows.Forms.Label()
		Me.lstEinheit = New System.Windows.Forms.ComboBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lstWellenlänge = New System.Windows.Forms.ComboBox()
		Me.chkLuft = New System.Windows.Forms.CheckBox()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.lblHoch2 = New System.Windows.Forms.Label()
		Me.lblHoch3 = New System.Windows.Forms.Label()
		Me.lblHoch4 = New System.Windows.Forms.Label()
		Me.txtF2 = New System.Windows.Forms.TextBox()
		Me.txtF0 = New System.Windows.Forms.TextBox()
		Me.txtF3 = New System.Windows.Forms.TextBox()
		Me.txtF4 = New System.Windows.Forms.TextBox()
		Me.txtF1 = New System.Windows.Forms.TextBox()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.txtAbschnitt = New System.Windows.Forms.TextBox()
		Me.lblSAKRes = New System.Windows.Forms.Label()
		Me.lblERes = New System.Windows.Forms.Label()
		Me.lblTRes = New System.Windows.Forms.Label()
		Me.lblSAK = New System.Windows.Forms.Label()
		Me.txtFaktor = New System.Windows.Forms.TextBox()
		Me.lblTransmission = New System.Windows.Forms.Label()
		Me.lblExtinktion = New System.Windows.Forms.Label()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.lblDezimalen = New System.Windows.Forms.Label()
		Me.txtDezimalen = New System.Windows.Forms.TextBox()
		Me.lblKüvette = New System.Windows.Forms.Label()
		Me.lblStern1 = New System.Windows.Forms.Label()
		Me.lblStern2 = New System.Windows.Forms.Label()
		Me.lblStern3 = New System.Windows.Forms.Label()
		Me.lblNummer = New System.Windows.Forms.Label()
		Me.lblOrt = New System.Windows.Forms.Label()
		Me.lblBezeichnung = New System.Windows.Forms.Label()
		Me.txtOrt = New System.Windows.Forms.TextBox()
		Me.txtNummer = New System.Windows.Forms.TextBox()
		Me.txtBezeichnung = New System.Windows.Forms.TextBox()
		Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
		Me.cmdCopy = New System.Windows.Forms.Button()
		Me.cmdLöschen = New System.Windows.Forms.Button()
		Me.cmdSaveReport = New System.Windows.Forms.Button()
		Me.cmdDrucken = New System.Windows.Forms.Button()
		Me.cmdAbbrechen = New System.Windows.Forms.Button()
		Me.GroupBox4 = New System.Windows.Forms.GroupBox()
		Me.lblResult2 = New System.Windows.Forms.Label()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkUseList = New System.Windows.Forms.CheckBox()
		Me.chkKüvettenkennung = New System.Windows.Forms.CheckBox()
		Me.lblCal40 = New System.Windows.Forms.Label()
		Me.lblCal10 = New System.Windows.Forms.Label()
		Me.lblCal50 = New System.Windows.Forms.Label()
		Me.lblCal20 = New System.Windows.Forms.Label()
		Me.lblCal14 = New System.Windows.Forms.Label()
		Me.cmdOpenOffice = New System.Windows.Forms.Button()
		Me.cmdExcel = New System.Windows.Forms.Button()
		Me.cmdLIS = New System.Windows.Forms.Button()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.rdbEBC)
		Me.GroupBox1.Controls.Add(Me.rdbNTU)
		Me.GroupBox1.Controls.Add(Me.cmdTrübung)
		Me.GroupBox1.Controls.Add(Me.cmdWeiter)
		Me.GroupBox1.Controls.Add(Me.cmdStop)
		Me.GroupBox1.Controls.Add(Me.lstMethoden)
		Me.GroupBox1.Controls.Add(Me.chkNTU)
		Me.GroupBox1.Controls.Add(Me.chkNeuNull)
		Me.GroupBox1.Controls.Add(Me.lblEinheit)
		Me.GroupBox1.Controls.Add(Me.lstEinheit)
		Me.GroupBox1.Controls.Add(Me.cmdOK)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Controls.Add(Me.lstWellenlänge)
		Me.GroupBox1.Controls.Add(Me.chkLuft)
		Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox1.Location = New System.Drawing.Point(12, 13)
		Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.GroupBox1.Size = New System.Drawing.Size(300, 224)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Einstellungen"
		'
		'rdbEBC
		'
		Me.rdbEBC.AutoSize = True
		Me.rdbEBC.Location = New System.Drawing.Point(157, 197)
		Me.rdbEBC.Name = "rdbEBC"
		Me.rdbEBC.Size = New System.Drawing.Size(52, 20)
		Me.rdbEBC.TabIndex = 10010
		Me.rdbEBC.TabStop = True
		Me.rdbEBC.Text = "EBC"
		Me.rdbEBC.UseVisualStyleBackColor = True
		'
		'rdbNTU
		'
		Me.rdbNTU.AutoSize = True
		Me.rdbNTU.Location = New System.Drawing.Point(40, 197)
		Me.rdbNTU.Name = "rdbNTU"
		Me.rdbNTU.Size = New System.Drawing.Size(52, 20)
		Me.rdbNTU.TabIndex = 10009
		Me.rdbNTU.TabStop = True
		Me.rdbNTU.Text = "NTU"
		Me.rdbNTU.UseVisualStyleBackColor = True
		'
		'cmdTrübung
		'
		Me.cmdTrübung.Image = CType(resources.GetObject("cmdTrübung.Image"), System.Drawing.Image)
		Me.cmdTrübung.Location = New System.Drawing.Point(254, 60)
		Me.cmdTrübung.Name = "cmdTrübung"
		Me.cmdTrübung.Size = New System.Drawing.Size(40, 40)
		Me.cmdTrübung.TabIndex = 10008
		Me.cmdTrübung.UseVisualStyleBackColor = True
		'
		'cmdWeiter
		'
		Me.cmdWeiter.Image = My.Resources.Resources.rec
		Me.cmdWeiter.Location = New System.Drawing.Point(254, 104)
		Me.cmdWeiter.Name = "cmdWeiter"
		Me.cmdWeiter.Size = New System.Drawing.Size(40, 40)
		Me.cmdWeiter.TabIndex = 10007
		Me.cmdWeiter.UseVisualStyleBackColor = True
		'
		'cmdStop
		'
		Me.cmdStop.Image = My.Resources.Resources.halt1
		Me.cmdStop.Location = New System.Drawing.Point(254, 148)
		Me.cmdStop.Name = "cmdStop"
		Me.cmdStop.Size = New System.Drawing.Size(40, 40)
		Me.cmdStop.TabIndex = 4042
		Me.cmdStop.UseVisualStyleBackColor = True
		'
		'lstMethoden
		'
		Me.lstMethoden.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.lstMethoden.ForeColor = System.Drawing.Color.Black
		Me.lstMethoden.FormattingEnabled = True
		Me.lstMethoden.Location = New System.Drawing.Point(28, 23)
		Me.lstMethoden.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.lstMethoden.Name = "lstMethoden"
		Me.lstMethoden.Size = New System.Drawing.Size(200, 24)
		Me.lstMethoden.TabIndex = 1000
		'
		'chkNTU
		'
		Me.chkNTU.AutoSize = True
		Me.chkNTU.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkNTU.ForeColor = System.Drawing.Color.Black
		Me.chkNTU.Location = New System.Drawing.Point(40, 171)
		Me.chkNTU.Name = "chkNTU"
		Me.chkNTU.Size = New System.Drawing.Size(133, 20)
		Me.chkNTU.TabIndex = 1050
		Me.chkNTU.Text = "auf Trübung prüfen"
		Me.chkNTU.UseVisualStyleBackColor = True
		'
		'chkNeuNull
		'
		Me.chkNeuNull.AutoSize = True
		Me.chkNeuNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkNeuNull.ForeColor = System.Drawing.Color.Black
		Me.chkNeuNull.Location = New System.Drawing.Point(40, 143)
		Me.chkNeuNull.Name = "chkNeuNull"
		Me.chkNeuNull.Size = New System.Drawing.Size(134, 20)
		Me.chkNeuNull.TabIndex = 1040
		Me.chkNeuNull.Text = "neu NULL messen"
		Me.chkNeuNull.UseVisualStyleBackColor = True
		'
		'lblEinheit
		'
		Me.lblEinheit.AutoSize = True
		Me.lblEinheit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEinheit.ForeColor = System.Drawing.Color.Black
		Me.lblEinheit.Location = New System.Drawing.Point(183, 92)
		Me.lblEinheit.Name = "lblEinheit"
		Me.lblEinheit.Size = New System.Drawing.Size(48, 16)
		Me.lblEinheit.TabIndex = 2111
		Me.lblEinheit.Text = "Einheit"
		'
		'lstEinheit
		'
		Me.lstEinheit.ForeColor = System.Drawing.Color.Black
		Me.lstEinheit.FormattingEnabled = True
		Me.lstEinheit.Location = New System.Drawing.Point(28, 89)
		Me.lstEinheit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.lstEinheit.Name = "lstEinheit"
		Me.lstEinheit.Size = New System.Drawing.Size(124, 24)
		Me.lstEinheit.TabIndex = 1020
		'
		'cmdOK
		'
		Me.cmdOK.Image = My.Resources.Resources.ok
		Me.cmdOK.Location = New System.Drawing.Point(254, 16)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(40, 40)
		Me.cmdOK.TabIndex = 1060
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Black
		Me.Label1.Location = New System.Drawing.Point(183, 60)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(26, 16)
		Me.Label1.TabIndex = 2100
		Me.Label1.Text = "nm"
		'
		'lstWellenlänge
		'
		Me.lstWellenlänge.ForeColor = System.Drawing.Color.Black
		Me.lstWellenlänge.FormattingEnabled = True
		Me.lstWellenlänge.Location = New System.Drawing.Point(28, 57)
		Me.lstWellenlänge.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.lstWellenlänge.Name = "lstWellenlänge"
		Me.lstWellenlänge.Size = New System.Drawing.Size(124, 24)
		Me.lstWellenlänge.TabIndex = 1010
		'
		'chkLuft
		'
		Me.chkLuft.AutoSize = True
		Me.chkLuft.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkLuft.ForeColor = System.Drawing.Color.Black
		Me.chkLuft.Location = New System.Drawing.Point(40, 118)
		Me.chkLuft.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.chkLuft.Name = "chkLuft"
		Me.chkLuft.Size = New System.Drawing.Size(87, 20)
		Me.chkLuft.TabIndex = 1030
		Me.chkLuft.Text = "gegen Luft"
		Me.chkLuft.UseVisualStyleBackColor = True
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.lblHoch2)
		Me.GroupBox2.Controls.Add(Me.lblHoch3)
		Me.GroupBox2.Controls.Add(Me.lblHoch4)
		Me.GroupBox2.Controls.Add(Me.txtF2)
		Me.GroupBox2.Controls.Add(Me.txtF0)
		Me.GroupBox2.Controls.Add(Me.txtF3)
		Me.GroupBox2.Controls.Add(Me.txtF4)
		Me.GroupBox2.Controls.Add(Me.txtF1)
		Me.GroupBox2.Controls.Add(Me.Label12)
		Me.GroupBox2.Controls.Add(Me.Label11)
		Me.GroupBox2.Controls.Add(Me.Label10)
		Me.GroupBox2.Controls.Add(Me.Label9)
		Me.GroupBox2.Controls.Add(Me.Label7)
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Controls.Add(Me.Label5)
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Controls.Add(Me.Label3)
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.txtAbschnitt)
		Me.GroupBox2.Controls.Add(Me.lblSAKRes)
		Me.GroupBox2.Controls.Add(Me.lblERes)
		Me.GroupBox2.Controls.Add(Me.lblTRes)
		Me.GroupBox2.Controls.Add(Me.lblSAK)
		Me.GroupBox2.Controls.Add(Me.txtFaktor)
		Me.GroupBox2.Controls.Add(Me.lblTransmission)
		Me.GroupBox2.Controls.Add(Me.lblExtinktion)
		Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox2.Location = New System.Drawing.Point(318, 13)
		Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.GroupBox2.Size = New System.Drawing.Size(314, 197)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Probe"
		'
		'lblHoch2
		'
		Me.lblHoch2.AutoSize = True
		Me.lblHoch2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHoch2.ForeColor = System.Drawing.Color.Black
		Me.lblHoch2.Location = New System.Drawing.Point(228, 98)
		Me.lblHoch2.Name = "lblHoch2"
		Me.lblHoch2.Size = New System.Drawing.Size(13, 14)
		Me.lblHoch2.TabIndex = 2039
		Me.lblHoch2.Text = "2"
		'
		'lblHoch3
		'
		Me.lblHoch3.AutoSize = True
		Me.lblHoch3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHoch3.ForeColor = System.Drawing.Color.Black
		Me.lblHoch3.Location = New System.Drawing.Point(127, 98)
		Me.lblHoch3.Name = "lblHoch3"
		Me.lblHoch3.Size = New System.Drawing.Size(13, 14)
		Me.lblHoch3.TabIndex = 2038
		Me.lblHoch3.Text = "3"
		'
		'lblHoch4
		'
		Me.lblHoch4.AutoSize = True
		Me.lblHoch4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHoch4.ForeColor = System.Drawing.Color.Black
		Me.lblHoch4.Location = New System.Drawing.Point(28, 98)
		Me.lblHoch4.Name = "lblHoch4"
		Me.lblHoch4.Size = New System.Drawing.Size(13, 14)
		Me.lblHoch4.TabIndex = 2037
		Me.lblHoch4.Text = "4"
		'
		'txtF2
		'
		Me.txtF2.CausesValidation = False
		Me.txtF2.ForeColor = System.Drawing.Color.Black
		Me.txtF2.Location = New System.Drawing.Point(253, 103)
		Me.txtF2.Name = "txtF2"
		Me.txtF2.Size = New System.Drawing.Size(51, 22)
		Me.txtF2.TabIndex = 2050
		'
		'txtF0
		'
		Me.txtF0.CausesValidation = False
		Me.txtF0.ForeColor = System.Drawing.Color.Black
		Me.txtF0.Location = New System.Drawing.Point(151, 135)
		Me.txtF0.Name = "txtF0"
		Me.txtF0.Size = New System.Drawing.Size(51, 22)
		Me.txtF0.TabIndex = 2070
		'
		'txtF3
		'
		Me.txtF3.CausesValidation = False
		Me.txtF3.ForeColor = System.Drawing.Color.Black
		Me.txtF3.Location = New System.Drawing.Point(151, 103)
		Me.txtF3.Name = "txtF3"
		Me.txtF3.Size = New System.Drawing.Size(51, 22)
		Me.txtF3.TabIndex = 2040
		'
		'txtF4
		'
		Me.txtF4.CausesValidation = False
		Me.txtF4.ForeColor = System.Drawing.Color.Black
		Me.txtF4.Location = New System.Drawing.Point(47, 103)
		Me.txtF4.Name = "txtF4"
		Me.txtF4.Size = New System.Drawing.Size(51, 22)
		Me.txtF4.TabIndex = 2020
		'
		'txtF1
		'
		Me.txtF1.CausesValidation = False
		Me.txtF1.ForeColor = System.Drawing.Color.Black
		Me.txtF1.Location = New System.Drawing.Point(47, 135)
		Me.txtF1.Name = "txtF1"
		Me.txtF1.Size = New System.Drawing.Size(51, 22)
		Me.txtF1.TabIndex = 2060
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.Color.Black
		Me.Label12.Location = New System.Drawing.Point(2, 141)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(16, 16)
		Me.Label12.TabIndex = 2030
		Me.Label12.Text = "+"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.Color.Black
		Me.Label11.Location = New System.Drawing.Point(102, 141)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(16, 16)
		Me.Label11.TabIndex = 2029
		Me.Label11.Text = "+"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.Color.Black
		Me.Label10.Location = New System.Drawing.Point(202, 106)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(16, 16)
		Me.Label10.TabIndex = 2027
		Me.Label10.Text = "+"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.Color.Black
		Me.Label9.Location = New System.Drawing.Point(102, 106)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(16, 16)
		Me.Label9.TabIndex = 2026
		Me.Label9.Text = "+"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.Color.Black
		Me.Label7.Location = New System.Drawing.Point(16, 141)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(32, 16)
		Me.Label7.TabIndex = 2024
		Me.Label7.Text = "E x "
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.Color.Black
		Me.Label6.Location = New System.Drawing.Point(218, 106)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(32, 16)
		Me.Label6.TabIndex = 2023
		Me.Label6.Text = "E x "
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.Color.Black
		Me.Label5.Location = New System.Drawing.Point(117, 106)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(32, 16)
		Me.Label5.TabIndex = 2022
		Me.Label5.Text = "E x "
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.Color.Black
		Me.Label4.Location = New System.Drawing.Point(18, 106)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(32, 16)
		Me.Label4.TabIndex = 2021
		Me.Label4.Text = "E x "
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.Color.Black
		Me.Label3.Location = New System.Drawing.Point(195, 64)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(16, 16)
		Me.Label3.TabIndex = 1950
		Me.Label3.Text = "+"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.Black
		Me.Label2.Location = New System.Drawing.Point(51, 64)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(32, 16)
		Me.Label2.TabIndex = 1940
		Me.Label2.Text = "E x "
		'
		'txtAbschnitt
		'
		Me.txtAbschnitt.CausesValidation = False
		Me.txtAbschnitt.ForeColor = System.Drawing.Color.Black
		Me.txtAbschnitt.Location = New System.Drawing.Point(241, 60)
		Me.txtAbschnitt.Name = "txtAbschnitt"
		Me.txtAbschnitt.Size = New System.Drawing.Size(63, 22)
		Me.txtAbschnitt.TabIndex = 2010
		'
		'lblSAKRes
		'
		Me.lblSAKRes.AutoSize = True
		Me.lblSAKRes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSAKRes.ForeColor = System.Drawing.Color.Red
		Me.lblSAKRes.Location = New System.Drawing.Point(99, 169)
		Me.lblSAKRes.Name = "lblSAKRes"
		Me.lblSAKRes.Size = New System.Drawing.Size(35, 16)
		Me.lblSAKRes.TabIndex = 2020
		Me.lblSAKRes.Text = "SAK"
		'
		'lblERes
		'
		Me.lblERes.AutoSize = True
		Me.lblERes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblERes.ForeColor = System.Drawing.Color.Red
		Me.lblERes.Location = New System.Drawing.Point(99, 19)
		Me.lblERes.Name = "lblERes"
		Me.lblERes.Size = New System.Drawing.Size(64, 16)
		Me.lblERes.TabIndex = 1910
		Me.lblERes.Text = "Extintion"
		'
		'lblTRes
		'
		Me.lblTRes.AutoSize = True
		Me.lblTRes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTRes.ForeColor = System.Drawing.Color.Black
		Me.lblTRes.Location = New System.Drawing.Point(99, 40)
		Me.lblTRes.Name = "lblTRes"
		Me.lblTRes.Size = New System.Drawing.Size(85, 16)
		Me.lblTRes.TabIndex = 1930
		Me.lblTRes.Text = "Transmission"
		'
		'lblSAK
		'
		Me.lblSAK.AutoSize = True
		Me.lblSAK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSAK.ForeColor = System.Drawing.Color.Red
		Me.lblSAK.Location = New System.Drawing.Point(8, 169)
		Me.lblSAK.Name = "lblSAK"
		Me.lblSAK.Size = New System.Drawing.Size(35, 16)
		Me.lblSAK.TabIndex = 2010
		Me.lblSAK.Text = "SAK"
		'
		'txtFaktor
		'
		Me.txtFaktor.CausesValidation = False
		Me.txtFaktor.ForeColor = System.Drawing.Color.Black
		Me.txtFaktor.Location = New System.Drawing.Point(102, 61)
		Me.txtFaktor.Name = "txtFaktor"
		Me.txtFaktor.Size = New System.Drawing.Size(63, 22)
		Me.txtFaktor.TabIndex = 2000
		'
		'lblTransmission
		'
		Me.lblTransmission.AutoSize = True
		Me.lblTransmission.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTransmission.ForeColor = System.Drawing.Color.Black
		Me.lblTransmission.Location = New System.Drawing.Point(8, 40)
		Me.lblTransmission.Name = "lblTransmission"
		Me.lblTransmission.Size = New System.Drawing.Size(85, 16)
		Me.lblTransmission.TabIndex = 1920
		Me.lblTransmission.Text = "Transmission"
		'
		'lblExtinktion
		'
		Me.lblExtinktion.AutoSize = True
		Me.lblExtinktion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExtinktion.ForeColor = System.Drawing.Color.Red
		Me.lblExtinktion.Location = New System.Drawing.Point(8, 19)
		Me.lblExtinktion.Name = "lblExtinktion"
		Me.lblExtinktion.Size = New System.Drawing.Size(64, 16)
		Me.lblExtinktion.TabIndex = 1900
		Me.lblExtinktion.Text = "Extintion"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.lblDezimalen)
		Me.GroupBox3.Controls.Add(Me.txtDezimalen)
		Me.GroupBox3.Controls.Add(Me.lblKüvette)
		Me.GroupBox3.Controls.Add(Me.lblStern1)
		Me.GroupBox3.Controls.Add(Me.lblStern2)
		Me.GroupBox3.Controls.Add(Me.lblStern3)
		Me.GroupBox3.Controls.Add(Me.lblNummer)
		Me.GroupBox3.Controls.Add(Me.lblOrt)
		Me.GroupBox3.Controls.Add(Me.lblBezeichnung)
		Me.GroupBox3.Controls.Add(Me.txtOrt)
		Me.GroupBox3.Controls.Add(Me.txtNummer)
		Me.GroupBox3.Controls.Add(Me.txtBezeichnung)
		Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox3.Location = New System.Drawing.Point(12, 282)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(620, 131)
		Me.GroupBox3.TabIndex = 1202
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Experiment Informationen"
		'
		'lblDezimalen
		'
		Me.lblDezimalen.AutoSize = True
		Me.lblDezimalen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDezimalen.ForeColor = System.Drawing.Color.Black
		Me.lblDezimalen.Location = New System.Drawing.Point(248, 100)
		Me.lblDezimalen.Name = "lblDezimalen"
		Me.lblDezimalen.Size = New System.Drawing.Size(93, 16)
		Me.lblDezimalen.TabIndex = 3022
		Me.lblDezimalen.Text = "Dezimalstellen"
		'
		'txtDezimalen
		'
		Me.txtDezimalen.ForeColor = System.Drawing.Color.Black
		Me.txtDezimalen.Location = New System.Drawing.Point(360, 97)
		Me.txtDezimalen.Name = "txtDezimalen"
		Me.txtDezimalen.Size = New System.Drawing.Size(31, 22)
		Me.txtDezimalen.TabIndex = 3021
		'
		'lblKüvette
		'
		Me.lblKüvette.AutoSize = True
		Me.lblKüvette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblKüvette.ForeColor = System.Drawing.Color.Black
		Me.lblKüvette.Location = New System.Drawing.Point(418, 100)
		Me.lblKüvette.Name = "lblKüvette"
		Me.lblKüvette.Size = New System.Drawing.Size(51, 16)
		Me.lblKüvette.TabIndex = 2181
		Me.lblKüvette.Text = "Küvette"
		'
		'lblStern1
		'
		Me.lblStern1.AutoSize = True
		Me.lblStern1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStern1.ForeColor = System.Drawing.Color.Red
		Me.lblStern1.Location = New System.Drawing.Point(601, 29)
		Me.lblStern1.Name = "lblStern1"
		Me.lblStern1.Size = New System.Drawing.Size(13, 16)
		Me.lblStern1.TabIndex = 2180
		Me.lblStern1.Text = "*"
		'
		'lblStern2
		'
		Me.lblStern2.AutoSize = True
		Me.lblStern2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStern2.ForeColor = System.Drawing.Color.Red
		Me.lblStern2.Location = New System.Drawing.Point(601, 63)
		Me.lblStern2.Name = "lblStern2"
		Me.lblStern2.Size = New System.Drawing.Size(13, 16)
		Me.lblStern2.TabIndex = 2170
		Me.lblStern2.Text = "*"
		'
		'lblStern3
		'
		Me.lblStern3.AutoSize = True
		Me.lblStern3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStern3.ForeColor = System.Drawing.Color.Red
		Me.lblStern3.Location = New System.Drawing.Point(228, 97)
		Me.lblStern3.Name = "lblStern3"
		Me.lblStern3.Size = New System.Drawing.Size(13, 16)
		Me.lblStern3.TabIndex = 2160
		Me.lblStern3.Text = "*"
		'
		'lblNummer
		'
		Me.lblNummer.AutoSize = True
		Me.lblNummer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNummer.ForeColor = System.Drawing.Color.Black
		Me.lblNummer.Location = New System.Drawing.Point(15, 100)
		Me.lblNummer.Name = "lblNummer"
		Me.lblNummer.Size = New System.Drawing.Size(28, 16)
		Me.lblNummer.TabIndex = 2140
		Me.lblNummer.Text = "ID :"
		'
		'lblOrt
		'
		Me.lblOrt.AutoSize = True
		Me.lblOrt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOrt.ForeColor = System.Drawing.Color.Black
		Me.lblOrt.Location = New System.Drawing.Point(15, 63)
		Me.lblOrt.Name = "lblOrt"
		Me.lblOrt.Size = New System.Drawing.Size(34, 16)
		Me.lblOrt.TabIndex = 2130
		Me.lblOrt.Text = "Ort :"
		'
		'lblBezeichnung
		'
		Me.lblBezeichnung.AutoSize = True
		Me.lblBezeichnung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblBezeichnung.ForeColor = System.Drawing.Color.Black
		Me.lblBezeichnung.Location = New System.Drawing.Point(15, 29)
		Me.lblBezeichnung.Name = "lblBezeichnung"
		Me.lblBezeichnung.Size = New System.Drawing.Size(91, 16)
		Me.lblBezeichnung.TabIndex = 2120
		Me.lblBezeichnung.Text = "Bezeichnung :"
		'
		'txtOrt
		'
		Me.txtOrt.ForeColor = System.Drawing.Color.Black
		Me.txtOrt.Location = New System.Drawing.Point(112, 60)
		Me.txtOrt.Name = "txtOrt"
		Me.txtOrt.Size = New System.Drawing.Size(483, 22)
		Me.txtOrt.TabIndex = 3010
		'
		'txtNummer
		'
		Me.txtNummer.ForeColor = System.Drawing.Color.Black
		Me.txtNummer.Location = New System.Drawing.Point(112, 97)
		Me.txtNummer.Name = "txtNummer"
		Me.txtNummer.Size = New System.Drawing.Size(110, 22)
		Me.txtNummer.TabIndex = 3020
		'
		'txtBezeichnung
		'
		Me.txtBezeichnung.ForeColor = System.Drawing.Color.Black
		Me.txtBezeichnung.Location = New System.Drawing.Point(112, 26)
		Me.txtBezeichnung.Name = "txtBezeichnung"
		Me.txtBezeichnung.Size = New System.Drawing.Size(483, 22)
		Me.txtBezeichnung.TabIndex = 3000
		'
		'cmdCopy
		'
		Me.cmdCopy.Image = My.Resources.Resources.copy
		Me.cmdCopy.Location = New System.Drawing.Point(181, 418)
		Me.cmdCopy.Name = "cmdCopy"
		Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
		Me.cmdCopy.TabIndex = 4020
		Me.cmdCopy.UseVisualStyleBackColor = True
		'
		'cmdLöschen
		'
		Me.cmdLöschen.Image = My.Resources.Resources.Muell
		Me.cmdLöschen.Location = New System.Drawing.Point(68, 464)
		Me.cmdLöschen.Name = "cmdLöschen"
		Me.cmdLöschen.Size = New System.Drawing.Size(40, 40)
		Me.cmdLöschen.TabIndex = 4040
		Me.cmdLöschen.UseVisualStyleBackColor = True
		'
		'cmdSaveReport
		'
		Me.cmdSaveReport.Image = My.Resources.Resources.saveprotokoll
		Me.cmdSaveReport.Location = New System.Drawing.Point(68, 419)
		Me.cmdSaveReport.Name = "cmdSaveReport"
		Me.cmdSaveReport.Size = New System.Drawing.Size(40, 40)
		Me.cmdSaveReport.TabIndex = 4010
		Me.cmdSaveReport.UseVisualStyleBackColor = True
		'
		'cmdDrucken
		'
		Me.cmdDrucken.Image = CType(resources.GetObject("cmdDrucken.Image"), System.Drawing.Image)
		Me.cmdDrucken.Location = New System.Drawing.Point(12, 464)
		Me.cmdDrucken.Name = "cmdDrucken"
		Me.cmdDrucken.Size = New System.Drawing.Size(40, 40)
		Me.cmdDrucken.TabIndex = 4030
		Me.cmdDrucken.UseVisualStyleBackColor = True
		'
		'cmdAbbrechen
		'
		Me.cmdAbbrechen.Image = My.Resources.Resources.ende
		Me.cmdAbbrechen.Location = New System.Drawing.Point(12, 418)
		Me.cmdAbbrechen.Name = "cmdAbbrechen"
		Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
		Me.cmdAbbrechen.TabIndex = 4000
		Me.cmdAbbrechen.UseVisualStyleBackColor = True
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.lblResult2)
		Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
		Me.GroupBox4.Location = New System.Drawing.Point(243, 419)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(389, 85)
		Me.GroupBox4.TabIndex = 2152
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Text = "Ergebnis"
		'
		'lblResult2
		'
		Me.lblResult2.AutoSize = True
		Me.lblResult2.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblResult2.ForeColor = System.Drawing.Color.Navy
		Me.lblResult2.Location = New System.Drawing.Point(3, 33)
		Me.lblResult2.Name = "lblResult2"
		Me.lblResult2.Size = New System.Drawing.Size(89, 29)
		Me.lblResult2.TabIndex = 2152
		Me.lblResult2.Text = "Label5"
		'
		'chkUseList
		'
		Me.chkUseList.AutoSize = True
		Me.chkUseList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUseList.ForeColor = System.Drawing.Color.Black
		Me.chkUseList.Location = New System.Drawing.Point(12, 247)
		Me.chkUseList.Name = "chkUseList"
		Me.chkUseList.Size = New System.Drawing.Size(117, 20)
		Me.chkUseList.TabIndex = 4041
		Me.chkUseList.Text = "Use sample list"
		Me.chkUseList.UseVisualStyleBackColor = True
		'
		'chkKüvettenkennung
		'
		Me.chkKüvettenkennung.AutoSize = True
		Me.chkKüvettenkennung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkKüvettenkennung.ForeColor = System.Drawing.Color.Black
		Me.chkKüvettenkennung.Location = New System.Drawing.Point(323, 247)
		Me.chkKüvettenkennung.Name = "chkKüvettenkennung"
		Me.chkKüvettenkennung.Size = New System.Drawing.Size(200, 20)
		Me.chkKüvettenkennung.TabIndex = 10005
		Me.chkKüvettenkennung.Text = "Küvettenkennung ausschalten"
		Me.chkKüvettenkennung.UseVisualStyleBackColor = True
		'
		'lblCal40
		'
		Me.lblCal40.AutoSize = True
		Me.lblCal40.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCal40.ForeColor = System.Drawing.Color.Black
		Me.lblCal40.Location = New System.Drawing.Point(498, 223)
		Me.lblCal40.Name = "lblCal40"
		Me.lblCal40.Size = New System.Drawing.Size(38, 14)
		Me.lblCal40.TabIndex = 10010
		Me.lblCal40.Text = "40 mm"
		'
		'lblCal10
		'
		Me.lblCal10.AutoSize = True
		Me.lblCal10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCal10.ForeColor = System.Drawing.Color.Black
		Me.lblCal10.Location = New System.Drawing.Point(321, 223)
		Me.lblCal10.Name = "lblCal10"
		Me.lblCal10.Size = New System.Drawing.Size(38, 14)
		Me.lblCal10.TabIndex = 10009
		Me.lblCal10.Text = "10 mm"
		'
		'lblCal50
		'
		Me.lblCal50.AutoSize = True
		Me.lblCal50.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCal50.ForeColor = System.Drawing.Color.Black
		Me.lblCal50.Location = New System.Drawing.Point(556, 223)
		Me.lblCal50.Name = "lblCal50"
		Me.lblCal50.Size = New System.Drawing.Size(38, 14)
		Me.lblCal50.TabIndex = 10008
		Me.lblCal50.Text = "50 mm"
		'
		'lblCal20
		'
		Me.lblCal20.AutoSize = True
		Me.lblCal20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCal20.ForeColor = System.Drawing.Color.Black
		Me.lblCal20.Location = New System.Drawing.Point(437, 223)
		Me.lblCal20.Name = "lblCal20"
		Me.lblCal20.Size = New System.Drawing.Size(41, 14)
		Me.lblCal20.TabIndex = 10007
		Me.lblCal20.Text = " 20 mm"
		'
		'lblCal14
		'
		Me.lblCal14.AutoSize = True
		Me.lblCal14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCal14.ForeColor = System.Drawing.Color.Black
		Me.lblCal14.Location = New System.Drawing.Point(379, 223)
		Me.lblCal14.Name = "lblCal14"
		Me.lblCal14.Size = New System.Drawing.Size(38, 14)
		Me.lblCal14.TabIndex = 10006
		Me.lblCal14.Text = "14 mm"
		'
		'cmdOpenOffice
		'
		Me.cmdOpenOffice.Image = My.Resources.Resources.ods
		Me.cmdOpenOffice.Location = New System.Drawing.Point(124, 464)
		Me.cmdOpenOffice.Name = "cmdOpenOffice"
		Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
		Me.cmdOpenOffice.TabIndex = 10020
		Me.cmdOpenOffice.UseVisualStyleBackColor = True
		'
		'cmdExcel
		'
		Me.cmdExcel.Image = My.Resources.Resources.excel3
		Me.cmdExcel.Location = New System.Drawing.Point(124, 419)
		Me.cmdExcel.Name = "cmdExcel"
		Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
		Me.cmdExcel.TabIndex = 10021
		Me.cmdExcel.UseVisualStyleBackColor = True
		'
		'cmdLIS
		'
		Me.cmdLIS.Image = My.Resources.Resources.lis
		Me.cmdLIS.Location = New System.Drawing.Point(181, 464)
		Me.cmdLIS.Name = "cmdLIS"
		Me.cmdLIS.Size = New System.Drawing.Size(40, 40)
		Me.cmdLIS.TabIndex = 10022
		Me.cmdLIS.UseVisualStyleBackColor = True
		'
		'frmStandard
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ControlLight
		Me.ClientSize = New System.Drawing.Size(650, 518)
		Me.Controls.Add(Me.cmdLIS)
		Me.Controls.Add(Me.cmdOpenOffice)
		Me.Controls.Add(Me.cmdExcel)
		Me.Controls.Add(Me.lblCal40)
		Me.Controls.Add(Me.lblCal10)
		Me.Controls.Add(Me.lblCal50)
		Me.Controls.Add(Me.lblCal20)
		Me.Controls.Add(Me.lblCal14)
		Me.Controls.Add(Me.chkKüvettenkennung)
		Me.Controls.Add(Me.chkUseList)
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me.cmdCopy)
		Me.Controls.Add(Me.cmdLöschen)
		Me.Controls.Add(Me.cmdSaveReport)
		Me.Controls.Add(Me.cmdDrucken)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.cmdAbbrechen)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.KeyPreview = True
		Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmStandard"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = "frmStandard"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
