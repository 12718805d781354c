Partial Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProbenwechsler))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdStandard = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtEintauchen = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPumpzeit = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstCOM = New System.Windows.Forms.ComboBox
        Me.cmdInit = New System.Windows.Forms.Button
        Me.BoxNull = New System.Windows.Forms.GroupBox
        Me.rbtNULLTeller = New System.Windows.Forms.RadioButton
        Me.rbtNULLRechts = New System.Windows.Forms.RadioButton
        Me.rbtNULLLinks = New System.Windows.Forms.RadioButton
        Me.chkLuftIndikator = New System.Windows.Forms.CheckBox
        Me.chkLuft = New System.Windows.Forms.CheckBox
        Me.txtNullpos = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbtRechts = New System.Windows.Forms.RadioButton
        Me.rbtLinks = New System.Windows.Forms.RadioButton
        Me.chkNadelspülen = New System.Windows.Forms.CheckBox
        Me.chkNach = New System.Windows.Forms.CheckBox
        Me.chkVor = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cmdPause = New System.Windows.Forms.Button
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.cmdHome = New System.Windows.Forms.Button
        Me.cmdSpülen = New System.Windows.Forms.Button
        Me.cmdSuchen = New System.Windows.Forms.Button
        Me.cmdText = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdOpenOffice = New System.Windows.Forms.Button
        Me.cmdExcel = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdStop = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lblMainStatus = New System.Windows.Forms.Label
        Me.lblProbe2 = New System.Windows.Forms.Label
        Me.lblProbe = New System.Windows.Forms.Label
        Me.lblResult = New System.Windows.Forms.Label
        Me.lblEinheit = New System.Windows.Forms.Label
        Me.lblExt = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblPos = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lblStern = New System.Windows.Forms.Label
        Me.lstWL2 = New System.Windows.Forms.ComboBox
        Me.lblWL2 = New System.Windows.Forms.Label
        Me.chkLoadScanMethods = New System.Windows.Forms.CheckBox
        Me.txtICUMSA = New System.Windows.Forms.TextBox
        Me.lblICUMSA = New System.Windows.Forms.Label
        Me.chkLoadColorMethods = New System.Windows.Forms.CheckBox
        Me.chkLoadMultiWLMethods = New System.Windows.Forms.CheckBox
        Me.chkLoadStandardMethods = New System.Windows.Forms.CheckBox
        Me.lblMethode = New System.Windows.Forms.Label
        Me.txtDezimalen = New System.Windows.Forms.TextBox
        Me.lstEinheit = New System.Windows.Forms.ComboBox
        Me.txtF4 = New System.Windows.Forms.TextBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.Button22 = New System.Windows.Forms.Button
        Me.Button23 = New System.Windows.Forms.Button
        Me.Button24 = New System.Windows.Forms.Button
        Me.txtF3 = New System.Windows.Forms.TextBox
        Me.txtF2 = New System.Windows.Forms.TextBox
        Me.txtF1 = New System.Windows.Forms.TextBox
        Me.txtF0 = New System.Windows.Forms.TextBox
        Me.lblFormel = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lstKuevette = New System.Windows.Forms.ComboBox
        Me.lstWellenlänge = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lstMethode = New System.Windows.Forms.ComboBox
        Me.txtBisProbe = New System.Windows.Forms.TextBox
        Me.txtVonProbe = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.BoxNull.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdStandard)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtEintauchen)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtPumpzeit)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lstCOM)
        Me.GroupBox1.Controls.Add(Me.cmdInit)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(14, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(239, 158)
        Me.GroupBox1.TabIndex = 1033
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "System"
        '
        'cmdStandard
        '
        Me.cmdStandard.Location = New System.Drawing.Point(184, 116)
        Me.cmdStandard.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdStandard.Name = "cmdStandard"
        Me.cmdStandard.Size = New System.Drawing.Size(32, 32)
        Me.cmdStandard.TabIndex = 1071
        Me.cmdStandard.Text = "!"
        Me.cmdStandard.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(8, 31)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 16)
        Me.Label9.TabIndex = 1022
        Me.Label9.Text = "COM-Port"
        '
        'txtEintauchen
        '
        Me.txtEintauchen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEintauchen.ForeColor = System.Drawing.Color.Black
        Me.txtEintauchen.Location = New System.Drawing.Point(155, 85)
        Me.txtEintauchen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtEintauchen.Name = "txtEintauchen"
        Me.txtEintauchen.Size = New System.Drawing.Size(79, 22)
        Me.txtEintauchen.TabIndex = 1021
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(8, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 1020
        Me.Label4.Text = "Tauchtiefe [mm]"
        '
        'txtPumpzeit
        '
        Me.txtPumpzeit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPumpzeit.ForeColor = System.Drawing.Color.Black
        Me.txtPumpzeit.Location = New System.Drawing.Point(155, 55)
        Me.txtPumpzeit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtPumpzeit.Name = "txtPumpzeit"
        Me.txtPumpzeit.Size = New System.Drawing.Size(79, 22)
        Me.txtPumpzeit.TabIndex = 1019
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 16)
        Me.Label3.TabIndex = 1018
        Me.Label3.Text = "Pumpzeit [s]"
        '
        'lstCOM
        '
        Me.lstCOM.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCOM.ForeColor = System.Drawing.Color.Black
        Me.lstCOM.FormattingEnabled = True
        Me.lstCOM.Location = New System.Drawing.Point(155, 22)
        Me.lstCOM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstCOM.Name = "lstCOM"
        Me.lstCOM.Size = New System.Drawing.Size(79, 24)
        Me.lstCOM.TabIndex = 1017
        '
        'cmdInit
        '
        Me.cmdInit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInit.ForeColor = System.Drawing.Color.Black
        Me.cmdInit.Location = New System.Drawing.Point(11, 116)
        Me.cmdInit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdInit.Name = "cmdInit"
        Me.cmdInit.Size = New System.Drawing.Size(124, 32)
        Me.cmdInit.TabIndex = 1016
        Me.cmdInit.Text = "Initialisieren"
        Me.cmdInit.UseVisualStyleBackColor = True
        '
        'BoxNull
        '
        Me.BoxNull.Controls.Add(Me.rbtNULLTeller)
        Me.BoxNull.Controls.Add(Me.rbtNULLRechts)
        Me.BoxNull.Controls.Add(Me.rbtNULLLinks)
        Me.BoxNull.Controls.Add(Me.chkLuftIndikator)
        Me.BoxNull.Controls.Add(Me.chkLuft)
        Me.BoxNull.Controls.Add(Me.txtNullpos)
        Me.BoxNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxNull.ForeColor = System.Drawing.Color.Navy
        Me.BoxNull.Location = New System.Drawing.Point(262, 2)
        Me.BoxNull.Name = "BoxNull"
        Me.BoxNull.Size = New System.Drawing.Size(201, 158)
        Me.BoxNull.TabIndex = 1034
        Me.BoxNull.TabStop = False
        Me.BoxNull.Text = "NULL"
        '
        'rbtNULLTeller
        '
        Me.rbtNULLTeller.AutoSize = True
        Me.rbtNULLTeller.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNULLTeller.ForeColor = System.Drawing.Color.Black
        Me.rbtNULLTeller.Location = New System.Drawing.Point(12, 72)
        Me.rbtNULLTeller.Name = "rbtNULLTeller"
        Me.rbtNULLTeller.Size = New System.Drawing.Size(112, 20)
        Me.rbtNULLTeller.TabIndex = 1030
        Me.rbtNULLTeller.TabStop = True
        Me.rbtNULLTeller.Text = "aufProbenteller"
        Me.rbtNULLTeller.UseVisualStyleBackColor = True
        '
        'rbtNULLRechts
        '
        Me.rbtNULLRechts.AutoSize = True
        Me.rbtNULLRechts.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNULLRechts.ForeColor = System.Drawing.Color.Black
        Me.rbtNULLRechts.Location = New System.Drawing.Point(12, 45)
        Me.rbtNULLRechts.Name = "rbtNULLRechts"
        Me.rbtNULLRechts.Size = New System.Drawing.Size(102, 20)
        Me.rbtNULLRechts.TabIndex = 1029
        Me.rbtNULLRechts.TabStop = True
        Me.rbtNULLRechts.Text = "Gefäß rechts"
        Me.rbtNULLRechts.UseVisualStyleBackColor = True
        '
        'rbtNULLLinks
        '
        Me.rbtNULLLinks.AutoSize = True
        Me.rbtNULLLinks.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNULLLinks.ForeColor = System.Drawing.Color.Black
        Me.rbtNULLLinks.Location = New System.Drawing.Point(12, 19)
        Me.rbtNULLLinks.Name = "rbtNULLLinks"
        Me.rbtNULLLinks.Size = New System.Drawing.Size(93, 20)
        Me.rbtNULLLinks.TabIndex = 1028
        Me.rbtNULLLinks.TabStop = True
        Me.rbtNULLLinks.Text = "Gefäß links"
        Me.rbtNULLLinks.UseVisualStyleBackColor = True
        '
        'chkLuftIndikator
        '
        Me.chkLuftIndikator.AutoSize = True
        Me.chkLuftIndikator.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLuftIndikator.ForeColor = System.Drawing.Color.Black
        Me.chkLuftIndikator.Location = New System.Drawing.Point(12, 129)
        Me.chkLuftIndikator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkLuftIndikator.Name = "chkLuftIndikator"
        Me.chkLuftIndikator.Size = New System.Drawing.Size(119, 20)
        Me.chkLuftIndikator.TabIndex = 1027
        Me.chkLuftIndikator.Text = "mit Luftindikator"
        Me.chkLuftIndikator.UseVisualStyleBackColor = True
        '
        'chkLuft
        '
        Me.chkLuft.AutoSize = True
        Me.chkLuft.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLuft.ForeColor = System.Drawing.Color.Black
        Me.chkLuft.Location = New System.Drawing.Point(12, 102)
        Me.chkLuft.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkLuft.Name = "chkLuft"
        Me.chkLuft.Size = New System.Drawing.Size(87, 20)
        Me.chkLuft.TabIndex = 1026
        Me.chkLuft.Text = "gegen Luft"
        Me.chkLuft.UseVisualStyleBackColor = True
        '
        'txtNullpos
        '
        Me.txtNullpos.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNullpos.Location = New System.Drawing.Point(139, 72)
        Me.txtNullpos.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtNullpos.Name = "txtNullpos"
        Me.txtNullpos.Size = New System.Drawing.Size(39, 22)
        Me.txtNullpos.TabIndex = 1025
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbtRechts)
        Me.GroupBox3.Controls.Add(Me.rbtLinks)
        Me.GroupBox3.Controls.Add(Me.chkNadelspülen)
        Me.GroupBox3.Controls.Add(Me.chkNach)
        Me.GroupBox3.Controls.Add(Me.chkVor)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(472, 1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(201, 158)
        Me.GroupBox3.TabIndex = 1035
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Spülen"
        '
        'rbtRechts
        '
        Me.rbtRechts.AutoSize = True
        Me.rbtRechts.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtRechts.ForeColor = System.Drawing.Color.Black
        Me.rbtRechts.Location = New System.Drawing.Point(11, 129)
        Me.rbtRechts.Name = "rbtRechts"
        Me.rbtRechts.Size = New System.Drawing.Size(130, 20)
        Me.rbtRechts.TabIndex = 1037
        Me.rbtRechts.TabStop = True
        Me.rbtRechts.Text = "Spüllösung rechts"
        Me.rbtRechts.UseVisualStyleBackColor = True
        '
        'rbtLinks
        '
        Me.rbtLinks.AutoSize = True
        Me.rbtLinks.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtLinks.ForeColor = System.Drawing.Color.Black
        Me.rbtLinks.Location = New System.Drawing.Point(11, 102)
        Me.rbtLinks.Name = "rbtLinks"
        Me.rbtLinks.Size = New System.Drawing.Size(121, 20)
        Me.rbtLinks.TabIndex = 1036
        Me.rbtLinks.TabStop = True
        Me.rbtLinks.Text = "Spüllösung links"
        Me.rbtLinks.UseVisualStyleBackColor = True
        '
        'chkNadelspülen
        '
        Me.chkNadelspülen.AutoSize = True
        Me.chkNadelspülen.Checked = True
        Me.chkNadelspülen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNadelspülen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNadelspülen.ForeColor = System.Drawing.Color.Black
        Me.chkNadelspülen.Location = New System.Drawing.Point(11, 75)
        Me.chkNadelspülen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkNadelspülen.Name = "chkNadelspülen"
        Me.chkNadelspülen.Size = New System.Drawing.Size(142, 20)
        Me.chkNadelspülen.TabIndex = 1035
        Me.chkNadelspülen.Text = "Nadel immer spülen"
        Me.chkNadelspülen.UseVisualStyleBackColor = True
        '
        'chkNach
        '
        Me.chkNach.AutoSize = True
        Me.chkNach.Checked = True
        Me.chkNach.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNach.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNach.ForeColor = System.Drawing.Color.Black
        Me.chkNach.Location = New System.Drawing.Point(12, 48)
        Me.chkNach.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkNach.Name = "chkNach"
        Me.chkNach.Size = New System.Drawing.Size(110, 20)
        Me.chkNach.TabIndex = 1034
        Me.chkNach.Text = "nach Sequenz"
        Me.chkNach.UseVisualStyleBackColor = True
        '
        'chkVor
        '
        Me.chkVor.AutoSize = True
        Me.chkVor.Checked = True
        Me.chkVor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVor.ForeColor = System.Drawing.Color.Black
        Me.chkVor.Location = New System.Drawing.Point(11, 21)
        Me.chkVor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkVor.Name = "chkVor"
        Me.chkVor.Size = New System.Drawing.Size(98, 20)
        Me.chkVor.TabIndex = 1033
        Me.chkVor.Text = "vor Sequenz"
        Me.chkVor.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdPause)
        Me.GroupBox5.Controls.Add(Me.cmdBeenden)
        Me.GroupBox5.Controls.Add(Me.cmdHome)
        Me.GroupBox5.Controls.Add(Me.cmdSpülen)
        Me.GroupBox5.Controls.Add(Me.cmdSuchen)
        Me.GroupBox5.Controls.Add(Me.cmdText)
        Me.GroupBox5.Controls.Add(Me.cmdPrint)
        Me.GroupBox5.Controls.Add(Me.cmdOpenOffice)
        Me.GroupBox5.Controls.Add(Me.cmdExcel)
        Me.GroupBox5.Controls.Add(Me.cmdCopy)
        Me.GroupBox5.Controls.Add(Me.cmdOK)
        Me.GroupBox5.Controls.Add(Me.cmdStop)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 462)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(659, 68)
        Me.GroupBox5.TabIndex = 1037
        Me.GroupBox5.TabStop = False
        '
        'cmdPause
        '
        Me.cmdPause.Image = My.Resources.Resources.pause
        Me.cmdPause.Location = New System.Drawing.Point(12, 17)
        Me.cmdPause.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.Size = New System.Drawing.Size(40, 40)
        Me.cmdPause.TabIndex = 10032
        Me.cmdPause.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = My.Resources.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(612, 18)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 10031
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'cmdHome
        '
        Me.cmdHome.Image = My.Resources.Resources.parking
        Me.cmdHome.Location = New System.Drawing.Point(193, 17)
        Me.cmdHome.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdHome.Name = "cmdHome"
        Me.cmdHome.Size = New System.Drawing.Size(40, 40)
        Me.cmdHome.TabIndex = 10030
        Me.cmdHome.UseVisualStyleBackColor = True
        '
        'cmdSpülen
        '
        Me.cmdSpülen.Image = My.Resources.Resources.flush
        Me.cmdSpülen.Location = New System.Drawing.Point(148, 17)
        Me.cmdSpülen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdSpülen.Name = "cmdSpülen"
        Me.cmdSpülen.Size = New System.Drawing.Size(40, 40)
        Me.cmdSpülen.TabIndex = 10029
        Me.cmdSpülen.UseVisualStyleBackColor = True
        '
        'cmdSuchen
        '
        Me.cmdSuchen.Image = My.Resources.Resources.fernglas
        Me.cmdSuchen.Location = New System.Drawing.Point(553, 18)
        Me.cmdSuchen.Name = "cmdSuchen"
        Me.cmdSuchen.Size = New System.Drawing.Size(40, 40)
        Me.cmdSuchen.TabIndex = 10027
        Me.cmdSuchen.UseVisualStyleBackColor = True
        '
        'cmdText
        '
        Me.cmdText.Image = My.Resources.Resources.text
        Me.cmdText.Location = New System.Drawing.Point(376, 17)
        Me.cmdText.Name = "cmdText"
        Me.cmdText.Size = New System.Drawing.Size(40, 40)
        Me.cmdText.TabIndex = 10026
        Me.cmdText.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(496, 18)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 10025
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(331, 17)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 10023
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(286, 17)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 10024
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(451, 18)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 10022
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(58, 17)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 1041
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Image = My.Resources.Resources.halt
        Me.cmdStop.Location = New System.Drawing.Point(103, 17)
        Me.cmdStop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(40, 40)
        Me.cmdStop.TabIndex = 1040
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblMainStatus)
        Me.GroupBox6.Controls.Add(Me.lblProbe2)
        Me.GroupBox6.Controls.Add(Me.lblProbe)
        Me.GroupBox6.Controls.Add(Me.lblResult)
        Me.GroupBox6.Controls.Add(Me.lblEinheit)
        Me.GroupBox6.Controls.Add(Me.lblExt)
        Me.GroupBox6.Controls.Add(Me.Label8)
        Me.GroupBox6.Controls.Add(Me.lblPos)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.lblStatus)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox6.Location = New System.Drawing.Point(14, 352)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(658, 104)
        Me.GroupBox6.TabIndex = 1038
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Status"
        '
        'lblMainStatus
        '
        Me.lblMainStatus.AutoSize = True
        Me.lblMainStatus.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainStatus.ForeColor = System.Drawing.Color.Navy
        Me.lblMainStatus.Location = New System.Drawing.Point(9, 20)
        Me.lblMainStatus.Name = "lblMainStatus"
        Me.lblMainStatus.Size = New System.Drawing.Size(102, 18)
        Me.lblMainStatus.TabIndex = 1020
        Me.lblMainStatus.Text = "Bezeichnung"
        '
        'lblProbe2
        '
        Me.lblProbe2.AutoSize = True
        Me.lblProbe2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbe2.ForeColor = System.Drawing.Color.Black
        Me.lblProbe2.Location = New System.Drawing.Point(153, 80)
        Me.lblProbe2.Name = "lblProbe2"
        Me.lblProbe2.Size = New System.Drawing.Size(63, 16)
        Me.lblProbe2.TabIndex = 1019
        Me.lblProbe2.Text = "Probe bis"
        '
        'lblProbe
        '
        Me.lblProbe.AutoSize = True
        Me.lblProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbe.ForeColor = System.Drawing.Color.Black
        Me.lblProbe.Location = New System.Drawing.Point(9, 80)
        Me.lblProbe.Name = "lblProbe"
        Me.lblProbe.Size = New System.Drawing.Size(83, 16)
        Me.lblProbe.TabIndex = 1018
        Me.lblProbe.Text = "Bezeichnung"
        '
        'lblResult
        '
        Me.lblResult.AutoSize = True
        Me.lblResult.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResult.ForeColor = System.Drawing.Color.Navy
        Me.lblResult.Location = New System.Drawing.Point(524, 57)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(61, 16)
        Me.lblResult.TabIndex = 1017
        Me.lblResult.Text = "100.3333"
        '
        'lblEinheit
        '
        Me.lblEinheit.AutoSize = True
        Me.lblEinheit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEinheit.ForeColor = System.Drawing.Color.Navy
        Me.lblEinheit.Location = New System.Drawing.Point(591, 57)
        Me.lblEinheit.Name = "lblEinheit"
        Me.lblEinheit.Size = New System.Drawing.Size(44, 16)
        Me.lblEinheit.TabIndex = 1016
        Me.lblEinheit.Text = "mg/l :"
        '
        'lblExt
        '
        Me.lblExt.AutoSize = True
        Me.lblExt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExt.ForeColor = System.Drawing.Color.Navy
        Me.lblExt.Location = New System.Drawing.Point(405, 57)
        Me.lblExt.Name = "lblExt"
        Me.lblExt.Size = New System.Drawing.Size(40, 16)
        Me.lblExt.TabIndex = 1015
        Me.lblExt.Text = "0.964"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(376, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 1014
        Me.Label8.Text = "E :"
        '
        'lblPos
        '
        Me.lblPos.AutoSize = True
        Me.lblPos.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPos.ForeColor = System.Drawing.Color.Navy
        Me.lblPos.Location = New System.Drawing.Point(339, 57)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(22, 16)
        Me.lblPos.TabIndex = 1013
        Me.lblPos.Text = "17"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(293, 57)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 16)
        Me.Label6.TabIndex = 1012
        Me.Label6.Text = "Pos. :"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Black
        Me.lblStatus.Location = New System.Drawing.Point(9, 54)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(63, 16)
        Me.lblStatus.TabIndex = 1011
        Me.lblStatus.Text = "Probe bis"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 533)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(659, 17)
        Me.ProgressBar1.TabIndex = 1039
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblStern)
        Me.GroupBox4.Controls.Add(Me.lstWL2)
        Me.GroupBox4.Controls.Add(Me.lblWL2)
        Me.GroupBox4.Controls.Add(Me.chkLoadScanMethods)
        Me.GroupBox4.Controls.Add(Me.txtICUMSA)
        Me.GroupBox4.Controls.Add(Me.lblICUMSA)
        Me.GroupBox4.Controls.Add(Me.chkLoadColorMethods)
        Me.GroupBox4.Controls.Add(Me.chkLoadMultiWLMethods)
        Me.GroupBox4.Controls.Add(Me.chkLoadStandardMethods)
        Me.GroupBox4.Controls.Add(Me.lblMethode)
        Me.GroupBox4.Controls.Add(Me.txtDezimalen)
        Me.GroupBox4.Controls.Add(Me.lstEinheit)
        Me.GroupBox4.Controls.Add(Me.txtF4)
        Me.GroupBox4.Controls.Add(Me.GroupBox10)
        Me.GroupBox4.Controls.Add(Me.txtF3)
        Me.GroupBox4.Controls.Add(Me.txtF2)
        Me.GroupBox4.Controls.Add(Me.txtF1)
        Me.GroupBox4.Controls.Add(Me.txtF0)
        Me.GroupBox4.Controls.Add(Me.lblFormel)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.lstKuevette)
        Me.GroupBox4.Controls.Add(Me.lstWellenlänge)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.lstMethode)
        Me.GroupBox4.Controls.Add(Me.txtBisProbe)
        Me.GroupBox4.Controls.Add(Me.txtVonProbe)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(14, 163)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(659, 187)
        Me.GroupBox4.TabIndex = 1040
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Methode"
        '
        'lblStern
        '
        Me.lblStern.AutoSize = True
        Me.lblStern.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStern.ForeColor = System.Drawing.Color.Red
        Me.lblStern.Location = New System.Drawing.Point(395, 47)
        Me.lblStern.Name = "lblStern"
        Me.lblStern.Size = New System.Drawing.Size(15, 19)
        Me.lblStern.TabIndex = 1047
        Me.lblStern.Text = "*"
        '
        'lstWL2
        '
        Me.lstWL2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWL2.FormattingEnabled = True
        Me.lstWL2.Location = New System.Drawing.Point(237, 78)
        Me.lstWL2.Name = "lstWL2"
        Me.lstWL2.Size = New System.Drawing.Size(74, 24)
        Me.lstWL2.TabIndex = 1046
        '
        'lblWL2
        '
        Me.lblWL2.AutoSize = True
        Me.lblWL2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL2.ForeColor = System.Drawing.Color.Black
        Me.lblWL2.Location = New System.Drawing.Point(144, 81)
        Me.lblWL2.Name = "lblWL2"
        Me.lblWL2.Size = New System.Drawing.Size(87, 16)
        Me.lblWL2.TabIndex = 1045
        Me.lblWL2.Text = "Wellenlänge :"
        '
        'chkLoadScanMethods
        '
        Me.chkLoadScanMethods.AutoSize = True
        Me.chkLoadScanMethods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLoadScanMethods.ForeColor = System.Drawing.Color.Black
        Me.chkLoadScanMethods.Location = New System.Drawing.Point(539, 19)
        Me.chkLoadScanMethods.Name = "chkLoadScanMethods"
        Me.chkLoadScanMethods.Size = New System.Drawing.Size(57, 20)
        Me.chkLoadScanMethods.TabIndex = 1044
        Me.chkLoadScanMethods.Text = "Scan"
        Me.chkLoadScanMethods.UseVisualStyleBackColor = True
        '
        'txtICUMSA
        '
        Me.txtICUMSA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtICUMSA.ForeColor = System.Drawing.Color.Black
        Me.txtICUMSA.Location = New System.Drawing.Point(582, 44)
        Me.txtICUMSA.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtICUMSA.Name = "txtICUMSA"
        Me.txtICUMSA.Size = New System.Drawing.Size(70, 22)
        Me.txtICUMSA.TabIndex = 1043
        '
        'lblICUMSA
        '
        Me.lblICUMSA.AutoSize = True
        Me.lblICUMSA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblICUMSA.ForeColor = System.Drawing.Color.Black
        Me.lblICUMSA.Location = New System.Drawing.Point(507, 47)
        Me.lblICUMSA.Name = "lblICUMSA"
        Me.lblICUMSA.Size = New System.Drawing.Size(66, 16)
        Me.lblICUMSA.TabIndex = 1042
        Me.lblICUMSA.Text = "Pos. von :"
        '
        'chkLoadColorMethods
        '
        Me.chkLoadColorMethods.AutoSize = True
        Me.chkLoadColorMethods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLoadColorMethods.ForeColor = System.Drawing.Color.Black
        Me.chkLoadColorMethods.Location = New System.Drawing.Point(354, 19)
        Me.chkLoadColorMethods.Name = "chkLoadColorMethods"
        Me.chkLoadColorMethods.Size = New System.Drawing.Size(60, 20)
        Me.chkLoadColorMethods.TabIndex = 1041
        Me.chkLoadColorMethods.Text = "Farbe"
        Me.chkLoadColorMethods.UseVisualStyleBackColor = True
        '
        'chkLoadMultiWLMethods
        '
        Me.chkLoadMultiWLMethods.AutoSize = True
        Me.chkLoadMultiWLMethods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLoadMultiWLMethods.ForeColor = System.Drawing.Color.Black
        Me.chkLoadMultiWLMethods.Location = New System.Drawing.Point(158, 19)
        Me.chkLoadMultiWLMethods.Name = "chkLoadMultiWLMethods"
        Me.chkLoadMultiWLMethods.Size = New System.Drawing.Size(79, 20)
        Me.chkLoadMultiWLMethods.TabIndex = 1040
        Me.chkLoadMultiWLMethods.Text = "Multi-WL"
        Me.chkLoadMultiWLMethods.UseVisualStyleBackColor = True
        '
        'chkLoadStandardMethods
        '
        Me.chkLoadStandardMethods.AutoSize = True
        Me.chkLoadStandardMethods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLoadStandardMethods.ForeColor = System.Drawing.Color.Black
        Me.chkLoadStandardMethods.Location = New System.Drawing.Point(13, 19)
        Me.chkLoadStandardMethods.Name = "chkLoadStandardMethods"
        Me.chkLoadStandardMethods.Size = New System.Drawing.Size(79, 20)
        Me.chkLoadStandardMethods.TabIndex = 1039
        Me.chkLoadStandardMethods.Text = "Standard"
        Me.chkLoadStandardMethods.UseVisualStyleBackColor = True
        '
        'lblMethode
        '
        Me.lblMethode.AutoSize = True
        Me.lblMethode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMethode.ForeColor = System.Drawing.Color.Black
        Me.lblMethode.Location = New System.Drawing.Point(12, 47)
        Me.lblMethode.Name = "lblMethode"
        Me.lblMethode.Size = New System.Drawing.Size(66, 16)
        Me.lblMethode.TabIndex = 1038
        Me.lblMethode.Text = "Methode :"
        '
        'txtDezimalen
        '
        Me.txtDezimalen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDezimalen.ForeColor = System.Drawing.Color.Black
        Me.txtDezimalen.Location = New System.Drawing.Point(437, 113)
        Me.txtDezimalen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtDezimalen.Name = "txtDezimalen"
        Me.txtDezimalen.Size = New System.Drawing.Size(74, 22)
        Me.txtDezimalen.TabIndex = 1033
        '
        'lstEinheit
        '
        Me.lstEinheit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEinheit.FormattingEnabled = True
        Me.lstEinheit.Location = New System.Drawing.Point(582, 113)
        Me.lstEinheit.Name = "lstEinheit"
        Me.lstEinheit.Size = New System.Drawing.Size(69, 24)
        Me.lstEinheit.TabIndex = 1032
        '
        'txtF4
        '
        Me.txtF4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtF4.ForeColor = System.Drawing.Color.Black
        Me.txtF4.Location = New System.Drawing.Point(488, 157)
        Me.txtF4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF4.Name = "txtF4"
        Me.txtF4.Size = New System.Drawing.Size(53, 22)
        Me.txtF4.TabIndex = 1031
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Button14)
        Me.GroupBox10.Controls.Add(Me.Button15)
        Me.GroupBox10.Controls.Add(Me.Button16)
        Me.GroupBox10.Controls.Add(Me.Button17)
        Me.GroupBox10.Controls.Add(Me.Button18)
        Me.GroupBox10.Controls.Add(Me.Button19)
        Me.GroupBox10.Controls.Add(Me.Button20)
        Me.GroupBox10.Controls.Add(Me.Button21)
        Me.GroupBox10.Controls.Add(Me.Button22)
        Me.GroupBox10.Controls.Add(Me.Button23)
        Me.GroupBox10.Controls.Add(Me.Button24)
        Me.GroupBox10.Location = New System.Drawing.Point(1, 257)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(659, 68)
        Me.GroupBox10.TabIndex = 1037
        Me.GroupBox10.TabStop = False
        '
        'Button14
        '
        Me.Button14.Image = My.Resources.Resources.ende
        Me.Button14.Location = New System.Drawing.Point(612, 18)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(40, 40)
        Me.Button14.TabIndex = 10031
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Image = My.Resources.Resources.parking
        Me.Button15.Location = New System.Drawing.Point(149, 17)
        Me.Button15.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(40, 40)
        Me.Button15.TabIndex = 10030
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Image = My.Resources.Resources.flush
        Me.Button16.Location = New System.Drawing.Point(104, 17)
        Me.Button16.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(40, 40)
        Me.Button16.TabIndex = 10029
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Image = My.Resources.Resources.fernglas
        Me.Button17.Location = New System.Drawing.Point(545, 18)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(40, 40)
        Me.Button17.TabIndex = 10027
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Image = My.Resources.Resources.text
        Me.Button18.Location = New System.Drawing.Point(353, 17)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(40, 40)
        Me.Button18.TabIndex = 10026
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button19
        '
        Me.Button19.Image = CType(resources.GetObject("Button19.Image"), System.Drawing.Image)
        Me.Button19.Location = New System.Drawing.Point(469, 18)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(40, 40)
        Me.Button19.TabIndex = 10025
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Image = My.Resources.Resources.ods
        Me.Button20.Location = New System.Drawing.Point(308, 17)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(40, 40)
        Me.Button20.TabIndex = 10023
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.Image = My.Resources.Resources.excel3
        Me.Button21.Location = New System.Drawing.Point(263, 17)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(40, 40)
        Me.Button21.TabIndex = 10024
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.Image = My.Resources.Resources.copy
        Me.Button22.Location = New System.Drawing.Point(424, 18)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(40, 40)
        Me.Button22.TabIndex = 10022
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Image = My.Resources.Resources.ok
        Me.Button23.Location = New System.Drawing.Point(14, 17)
        Me.Button23.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(40, 40)
        Me.Button23.TabIndex = 1041
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Image = My.Resources.Resources.halt
        Me.Button24.Location = New System.Drawing.Point(59, 17)
        Me.Button24.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(40, 40)
        Me.Button24.TabIndex = 1040
        Me.Button24.UseVisualStyleBackColor = True
        '
        'txtF3
        '
        Me.txtF3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtF3.ForeColor = System.Drawing.Color.Black
        Me.txtF3.Location = New System.Drawing.Point(392, 157)
        Me.txtF3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF3.Name = "txtF3"
        Me.txtF3.Size = New System.Drawing.Size(53, 22)
        Me.txtF3.TabIndex = 1030
        '
        'txtF2
        '
        Me.txtF2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtF2.ForeColor = System.Drawing.Color.Black
        Me.txtF2.Location = New System.Drawing.Point(284, 157)
        Me.txtF2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF2.Name = "txtF2"
        Me.txtF2.Size = New System.Drawing.Size(53, 22)
        Me.txtF2.TabIndex = 1029
        '
        'txtF1
        '
        Me.txtF1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtF1.ForeColor = System.Drawing.Color.Black
        Me.txtF1.Location = New System.Drawing.Point(165, 157)
        Me.txtF1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF1.Name = "txtF1"
        Me.txtF1.Size = New System.Drawing.Size(53, 22)
        Me.txtF1.TabIndex = 1028
        '
        'txtF0
        '
        Me.txtF0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtF0.ForeColor = System.Drawing.Color.Black
        Me.txtF0.Location = New System.Drawing.Point(44, 157)
        Me.txtF0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF0.Name = "txtF0"
        Me.txtF0.Size = New System.Drawing.Size(53, 22)
        Me.txtF0.TabIndex = 1027
        '
        'lblFormel
        '
        Me.lblFormel.AutoSize = True
        Me.lblFormel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormel.ForeColor = System.Drawing.Color.Black
        Me.lblFormel.Location = New System.Drawing.Point(10, 139)
        Me.lblFormel.Name = "lblFormel"
        Me.lblFormel.Size = New System.Drawing.Size(100, 16)
        Me.lblFormel.TabIndex = 1026
        Me.lblFormel.Text = "Y = F1 * X + F0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(451, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 16)
        Me.Label12.TabIndex = 1025
        Me.Label12.Text = "F4 :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(357, 160)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 16)
        Me.Label11.TabIndex = 1024
        Me.Label11.Text = "F3 :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(247, 160)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 16)
        Me.Label10.TabIndex = 1023
        Me.Label10.Text = "F2 :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(128, 160)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 16)
        Me.Label7.TabIndex = 1022
        Me.Label7.Text = "F1 :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(10, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 16)
        Me.Label5.TabIndex = 1021
        Me.Label5.Text = "F0 :"
        '
        'lstKuevette
        '
        Me.lstKuevette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstKuevette.FormattingEnabled = True
        Me.lstKuevette.Location = New System.Drawing.Point(582, 80)
        Me.lstKuevette.Name = "lstKuevette"
        Me.lstKuevette.Size = New System.Drawing.Size(69, 24)
        Me.lstKuevette.TabIndex = 1019
        '
        'lstWellenlänge
        '
        Me.lstWellenlänge.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWellenlänge.FormattingEnabled = True
        Me.lstWellenlänge.Location = New System.Drawing.Point(436, 80)
        Me.lstWellenlänge.Name = "lstWellenlänge"
        Me.lstWellenlänge.Size = New System.Drawing.Size(74, 24)
        Me.lstWellenlänge.TabIndex = 1018
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(517, 81)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(59, 16)
        Me.Label16.TabIndex = 1017
        Me.Label16.Text = "Küvette :"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(517, 114)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 16)
        Me.Label15.TabIndex = 1016
        Me.Label15.Text = "Einheit :"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(314, 116)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(77, 16)
        Me.Label14.TabIndex = 1015
        Me.Label14.Text = "Dezimalen :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(314, 81)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(87, 16)
        Me.Label13.TabIndex = 1014
        Me.Label13.Text = "Wellenlänge :"
        '
        'lstMethode
        '
        Me.lstMethode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMethode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMethode.FormattingEnabled = True
        Me.lstMethode.Location = New System.Drawing.Point(85, 44)
        Me.lstMethode.Name = "lstMethode"
        Me.lstMethode.Size = New System.Drawing.Size(309, 24)
        Me.lstMethode.TabIndex = 1013
        '
        'txtBisProbe
        '
        Me.txtBisProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBisProbe.ForeColor = System.Drawing.Color.Black
        Me.txtBisProbe.Location = New System.Drawing.Point(85, 113)
        Me.txtBisProbe.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtBisProbe.Name = "txtBisProbe"
        Me.txtBisProbe.Size = New System.Drawing.Size(53, 22)
        Me.txtBisProbe.TabIndex = 1012
        '
        'txtVonProbe
        '
        Me.txtVonProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVonProbe.ForeColor = System.Drawing.Color.Black
        Me.txtVonProbe.Location = New System.Drawing.Point(85, 80)
        Me.txtVonProbe.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtVonProbe.Name = "txtVonProbe"
        Me.txtVonProbe.Size = New System.Drawing.Size(53, 22)
        Me.txtVonProbe.TabIndex = 1011
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(8, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 1010
        Me.Label2.Text = "Pos. bis :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 16)
        Me.Label1.TabIndex = 1009
        Me.Label1.Text = "Pos. von :"
        '
        'frmProbenwechsler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(685, 553)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.BoxNull)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProbenwechsler"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmProbenwechsler"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.BoxNull.ResumeLayout(False)
        Me.BoxNull.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
